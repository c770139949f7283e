/*
 * Base for the property, structure, floor and room nodes. It holds the Revit id and name, GUID,
 * title and code, plus the matching XML parameter id-or-code, GUID and title, all as strings.
 */
namespace Pelrazo.Classes
{
  public class ACGeneral
  {
    private string _IdRevit;
    private string _NameRevit;
    private string _GUID;
    private string _Title;
    private string _Code;
    private string _XmlParameterIDorCode;
    private string _XmlParameterGUID;
    private string _XmlParameterTitle;

    public string IdRevit { get => _IdRevit; set => _IdRevit = value; }
    public string NameRevit { get => _NameRevit; set => _NameRevit = value; }
    public string GUID { get => _GUID; set => _GUID = value; }
    public string Title { get => _Title; set => _Title = value; }
    public string Code { get => _Code; set => _Code = value; }
    public string XmlParameterIDorCode { get => _XmlParameterIDorCode; set => _XmlParameterIDorCode = value; }
    public string XmlParameterGUID { get => _XmlParameterGUID; set => _XmlParameterGUID = value; }
    public string XmlParameterTitle { get => _XmlParameterTitle; set => _XmlParameterTitle = value; }

    public ACGeneral()
    {
      // Every field starts as an empty string, not null, so it can be compared or concatenated
      // without a null check; ACProperty and ACStructure then replace IdRevit with a new id.
      IdRevit = "";
      NameRevit = "";
      GUID = "";
      Title = "";
      Code = "";
      XmlParameterIDorCode = "";
      XmlParameterGUID = "";
      XmlParameterTitle = "";
    }
  }
}
