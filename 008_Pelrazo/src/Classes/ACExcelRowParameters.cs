/*
 * Holds the named parameters of one Excel row; Clone returns a new collection filled with each
 * parameter's own Clone.
 */
using System.Collections.ObjectModel;

namespace Pelrazo.Classes
{
  public class ACExcelRowParameters : ObservableCollection<ACExcelParameter>
  {
    public ACExcelRowParameters()
    {
    }

    public ACExcelRowParameters Clone()
    {
      var excelRowParameters = new ACExcelRowParameters();
      foreach (var parameter in this)
      {
        excelRowParameters.Add(parameter.Clone());
      }
      return excelRowParameters;
    }
  }
}
