/*
 * Holds shared names; ProjectName is used as the ribbon panel's title.
 */
namespace PrintSheetsToPdf
{
  public class ACHelper
  {
    public static string ProjectName = "Print Sheets to Pdf";
    public static string FamilyTemplateGenericModelName = "Generic Model";

    public static void GetRevitFileNamesList(string path)
    {
    }
  }
}
