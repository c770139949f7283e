/*
 * Adds a Value string, the text to write into an element parameter, to the XML parameter
 * description. CloneAsParameterToUpdateWithValue builds a new instance from copies of the
 * descriptive strings and the Value.
 */
using System;

namespace Pelrazo.Classes
{
    public class ACParameterToUpdate : ACXmlParameter
    {
        public string Value { get; set; }

        public ACParameterToUpdate()
        {
            this.Value = "";
        }

        public ACParameterToUpdate CloneAsParameterToUpdateWithValue()
        {
            return new ACParameterToUpdate()
            {
                Category = String.Copy(this.Category),
                TakeValueFromColumn = String.Copy(this.TakeValueFromColumn),
                ClassList = String.Copy(this.ClassList),
                ValueList = String.Copy(this.ValueList),
                Group = String.Copy(this.Group),
                Type = String.Copy(this.Type),
                Title = String.Copy(this.Title),
                Value = String.Copy(this.Value),
            };
        }
    }
}
