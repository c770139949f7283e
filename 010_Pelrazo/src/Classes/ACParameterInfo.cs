/*
 * Describes a shared parameter by its name, group and type. The constructor fills in defaults, so
 * an instance is usable before any property is set.
 */
namespace Pelrazo.Classes
{
    public class ACParameterInfo
    {
        public ACParameterInfo()
        {
            ParameterName = "";
            // The group is stored by casting an integer value to the enum; the name starts empty
            // and the type defaults to Text.
            ParameterGroup = (Autodesk.Revit.DB.BuiltInParameterGroup)(-5000173); // Default
            ParameterType = Autodesk.Revit.DB.ParameterType.Text;       // Default
        }

        private string _parameterName;
        public string ParameterName { get { return _parameterName; } set { _parameterName = value; } }

        private Autodesk.Revit.DB.BuiltInParameterGroup _parameterGroup;
        public Autodesk.Revit.DB.BuiltInParameterGroup ParameterGroup { get { return _parameterGroup; } set { _parameterGroup = value; } }

        private Autodesk.Revit.DB.ParameterType _parameterType;
        public Autodesk.Revit.DB.ParameterType ParameterType { get { return _parameterType; } set { _parameterType = value; } }
    }
}
