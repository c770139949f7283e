/*
 * Reads the first worksheet of an .xlsx file into this collection, with one ACExcelRowParameters
 * for each data row. The first sheet row gives the column names, and each later row is copied into
 * a DataTable. Columns with a real header form a template of named parameters. Each data row gets
 * a clone of that template, filled with its own cell text.
 */
using Autodesk.Revit.DB;
using ExcelDataReader;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;

namespace Pelrazo.Classes
{
  public class ACExcelParameters : ObservableCollection<ACExcelRowParameters>
  {
    public ACExcelParameters()
    {
    }

    public void ReadExcel(string pExcelPathFile)
    {
      // Earlier rows are dropped, so each call holds the contents of one file only.
      this.Clear();

      FileStream fileStream = File.Open(pExcelPathFile, FileMode.Open, FileAccess.Read);
      IExcelDataReader excelReader = ExcelReaderFactory.CreateOpenXmlReader(fileStream);
      // The first row gives the column names (an empty one is named Column<index>).
      DataSet dataSet = new DataSet();
      DataTable sheet = dataSet.Tables.Add();
      while (excelReader.Read())
        if (sheet.Columns.Count == 0)
          for (int c = 0; c < excelReader.FieldCount; c++)
            sheet.Columns.Add(string.IsNullOrEmpty(excelReader.GetValue(c)?.ToString()) ? "Column" + c : excelReader.GetValue(c).ToString());
        else
        {
          object[] values = new object[excelReader.FieldCount];
          excelReader.GetValues(values);
          sheet.Rows.Add(values);
        }
      excelReader.Close();
      if (dataSet == null) return;
      DataTableCollection dataTableCollection = dataSet.Tables;
      if (dataTableCollection.Count == 0) return;
      DataTable dataTable = dataTableCollection[0];
      DataColumnCollection dataTableColumns = dataTable.Columns;
      DataRowCollection dataTableRows = dataTable.Rows;
      ACExcelRowParameters excelRowParameters = new ACExcelRowParameters();
      int columnIndex = 0;
      foreach (DataColumn dataTableColumn in dataTableColumns)
      {
        // Drops auto-named columns: an empty header in the fourth column is named Column3 and
        // skipped, as is a real header that starts with that same text.
        if (!dataTableColumn.Caption.StartsWith("Column" + columnIndex))
          excelRowParameters.Add(new ACExcelParameter() { ParameterName = dataTableColumn.Caption });
        columnIndex++;
      }
      foreach (DataRow dataTableRow in dataTableRows)
      {
        // Clone gives each row its own parameter objects, so filling values leaves the template
        // and earlier rows unchanged.
        var rowParameters = excelRowParameters.Clone();
        for (int i = 0; i < rowParameters.Count; i++)
        {
          var parameter = rowParameters[i];
          // Cells are looked up by column name; an empty cell holds DBNull, whose ToString gives
          // an empty string.
          parameter.ParameterValue = dataTableRow[parameter.ParameterName].ToString();
        }
          
        this.Add(rowParameters);
      }
    }
  }
}
