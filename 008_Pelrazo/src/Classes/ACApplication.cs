/*
 * Holds the current Revit application and document objects in static properties so other classes,
 * such as ACImporter, can reach them; assigning ExternalCommandData fills all four at once.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Pelrazo.Classes
{
    public static class ACApplication
    {
        private static UIApplication _UIApplication;
        private static Application _Application;
        private static UIDocument _UIDocument;
        private static Document _Document;

        public static ExternalCommandData ExternalCommandData
        {
            // Each value is read from the one set before it, so the order matters; with no active
            // document, ActiveUIDocument is null and reading its Document throws.
            set
            {
                UIApplication = value.Application;
                Application = UIApplication.Application;
                UIDocument = UIApplication.ActiveUIDocument;
                Document = UIDocument.Document;
            }
        }

        public static UIApplication UIApplication { get => _UIApplication; set => _UIApplication = value; }
        public static Application Application { get => _Application; set => _Application = value; }
        public static UIDocument UIDocument { get => _UIDocument; set => _UIDocument = value; }
        public static Document Document { get => _Document; set => _Document = value; }
    }
}
