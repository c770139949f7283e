using Riext = Autodesk.Revit.Exceptions;
using Rida = Autodesk.Revit.DB.Architecture;
using Ria = Autodesk.Revit.ApplicationServices;
using Rimex = Autodesk.Revit.DB.ExtensibleStorage;
using Ride = Autodesk.Revit.DB.Events;
using Ridt = Autodesk.Revit.DB.Mechanical;
using Riee = Autodesk.Revit.DB.Plumbing;
using Riebe = Autodesk.Revit.DB.Structure;
using Rs = Autodesk.Revit.Attributes;
using Ru = Autodesk.Revit.UI;
using Rub = Autodesk.Revit.UI.Events;
using Rue = Autodesk.Revit.UI.Selection;
using Ruel = Autodesk.Revit.ApplicationServices;
using Ruelm = Autodesk.Revit.DB;

namespace Pelrazo
{
    public static class ACApplication
    {
        private static Ru.UIApplication _uiApplication;
        public static Ru.UIApplication UIApplication
        {
            get { return _uiApplication; }
            set { _uiApplication = value; }
        }

        private static Ria.Application _application;
        public static Ria.Application Application
        {
            get { return _application; }
            set { _application = value; }
        }

        private static Ru.UIDocument _uiDocument;
        public static Ru.UIDocument UIDocument
        {
            get { return _uiDocument; }
            set { _uiDocument = value; }
        }

        private static Ruelm.Document _document;
        public static Ruelm.Document Document
        {
            get { return _document; }
            set { _document = value; }
        }

        public static Ru.ExternalCommandData ExternalCommandData
        {
            set
            {
                UIApplication = value.Application;
                Application = UIApplication.Application;
                UIDocument = UIApplication.ActiveUIDocument;
                Document = UIDocument.Document;                
                // 008's classes that 010 uses (ACVersionHandler, ACSharedParametersManager) read their own
                Pelrazo.Classes.ACApplication.ExternalCommandData = value;
            }
        }
    }
}
