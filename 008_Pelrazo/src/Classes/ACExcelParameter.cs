/*
 * Holds one name and value pair of strings, both starting empty; Clone returns a new instance
 * carrying copies of both strings.
 */
using System;

namespace Pelrazo.Classes
{
    public class ACExcelParameter
    {
        public string ParameterName { get; set; }
        public string ParameterValue { get; set; }

        public ACExcelParameter()
        {
            this.ParameterName = "";
            this.ParameterValue = "";

        }

        public ACExcelParameter Clone()
        {
            return new ACExcelParameter()
            {
                ParameterName = String.Copy(this.ParameterName),
                ParameterValue = String.Copy( this.ParameterValue ),
                
            };
        }

    }

    
}
