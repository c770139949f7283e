/*
 * A plain pair of a name string and a value string, with no behaviour; both stay null until they
 * are set.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.UI;
using Autodesk.Revit;

namespace Pelrazo.Classes
{
    public class ACField
    {
        public ACField()
        {
        }
        private string _name;
        public string Name { get { return _name; } set { _name = value; } }

        private string _value;
        public string Value { get { return _value; } set { _value = value; } }
    }
}
