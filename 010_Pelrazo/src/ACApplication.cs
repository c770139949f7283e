/*
 * Holds the Revit UI application, application, active UI document and document as static state, so
 * any code can reach them without passing them around. Setting ExternalCommandData fills all four
 * at once, and each one is read from the one set just before it. It also passes the same data on
 * to Pelrazo.Classes.ACApplication, so both static holders point at the same session.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Pelrazo
{
    public static class ACApplication
    {
        private static UIApplication _uiApplication;
        public static UIApplication UIApplication
        {
            get { return _uiApplication; }
            set { _uiApplication = value; }
        }

        private static Application _application;
        public static Application Application
        {
            get { return _application; }
            set { _application = value; }
        }

        private static UIDocument _uiDocument;
        public static UIDocument UIDocument
        {
            get { return _uiDocument; }
            set { _uiDocument = value; }
        }

        private static Document _document;
        public static Document Document
        {
            get { return _document; }
            set { _document = value; }
        }

        /// <summary>
        /// Write-only: the order of the four assignments matters, because each step reads the
        /// property that the step before it has just set.
        /// </summary>
        public static ExternalCommandData ExternalCommandData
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
