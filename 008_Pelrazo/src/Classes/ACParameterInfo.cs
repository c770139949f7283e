/*
 * Carries one parameter's name, text value, tag, group and type to ACParametersManager; ACImporter
 * fills only the name and value and leaves the rest at their defaults.
 */
using Autodesk.Revit.DB;

namespace Pelrazo.Classes
{
    public class ACParameterInfo
    {
        private string _ParameterName;
        private string _ParameterValue;
        private string _Tag;
        private BuiltInParameterGroup _ParameterGroup;
        private ParameterType _ParameterType;

        public string ParameterName { get => _ParameterName; set => _ParameterName = value; }
        public string ParameterValue { get => _ParameterValue; set => _ParameterValue = value; }
        public string Tag { get => _Tag; set => _Tag = value; }
        public BuiltInParameterGroup ParameterGroup { get => _ParameterGroup; set => _ParameterGroup = value; }
        public ParameterType ParameterType { get => _ParameterType; set => _ParameterType = value; }

        /// <summary>
        /// The defaults are empty strings rather than null, the Data parameter group and the Text
        /// type.
        /// </summary>
        public ACParameterInfo()
        {
            ParameterName = "";
            ParameterValue = "";
            Tag = "";
            ParameterGroup = BuiltInParameterGroup.PG_DATA;
            ParameterType = ParameterType.Text;
        }

        /// <summary>
        /// Copies all five members; because strings are immutable, the copy can be changed without
        /// affecting the original.
        /// </summary>
        public ACParameterInfo Clone()
        {
            return new ACParameterInfo()
            {
                ParameterName = this.ParameterName,
                ParameterValue = this.ParameterValue,
                Tag = this.Tag,
                ParameterGroup = this.ParameterGroup,
                ParameterType = this.ParameterType
            };
        }
    }
}
