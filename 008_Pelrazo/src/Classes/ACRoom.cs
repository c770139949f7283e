/*
 * Room node with measured values and the data used to write them out. It holds height and
 * perimeter in millimetres, four area figures each paired with an XML title and a polygon
 * collection, three column names, a class list URL and a list of further parameters. The
 * constructor creates the four polygon collections and the parameter list, so these are non-null
 * on a new room. The ACRoom string fields are left null.
 */
using Galberix.Fi2express;
using Autodesk.Revit.DB.Architecture;
using System.Collections.Generic;

namespace Pelrazo.Classes
{
  public class ACRoom : ACGeneral
  {
    /// <summary>
    /// Height and perimeter are decimal while the areas are double, so arithmetic that mixes them
    /// needs an explicit cast.
    /// </summary>
    private decimal _HeightInMM;
    private decimal _PerimeterInMM;
    private double _AreaBRA;
    private double _AreaBTA;
    private double _AreaNTA;
    private double _AreaStandard;
    /// <summary>
    /// XML titles for the four area figures, paired by name with AreaBRA, AreaBTA, AreaNTA and
    /// AreaStandard; unlike the ACGeneral strings they start as null.
    /// </summary>
    private string _TitleXmlAreaBRA;
    private string _TitleXmlAreaBTA;
    private string _TitleXmlAreaNTA;
    private string _TitleXmlAreaStandard;
    /// <summary>
    /// Column names to take values from; no default is set, so a caller must check for null before
    /// use.
    /// </summary>
    private string _TakeValueFromColumnName;
    private string _TakeValueFromColumnCode;
    private string _TakeValueFromColumnDescription;
    /// <summary>
    /// Extra parameters of the room beyond the fixed area and size fields.
    /// </summary>
    private List<ACParameterInfo> _OtherParametersList;
    private string _ClassListUrl;
    private PolygonCollection _PolygonCollectionBRA;
    private PolygonCollection _PolygonCollectionBTA;
    private PolygonCollection _PolygonCollectionNTA;
    private PolygonCollection _PolygonCollectionAreaStandard;

    public decimal HeightInMM { get => _HeightInMM; set => _HeightInMM = value; }
    public decimal PerimeterInMM { get => _PerimeterInMM; set => _PerimeterInMM = value; }
    public double AreaBRA { get => _AreaBRA; set => _AreaBRA = value; }
    public double AreaBTA { get => _AreaBTA; set => _AreaBTA = value; }
    public double AreaNTA { get => _AreaNTA; set => _AreaNTA = value; }
    public double AreaStandard { get => _AreaStandard; set => _AreaStandard = value; }
    public string TitleXmlAreaBRA { get => _TitleXmlAreaBRA; set => _TitleXmlAreaBRA = value; }
    public string TitleXmlAreaBTA { get => _TitleXmlAreaBTA; set => _TitleXmlAreaBTA = value; }
    public string TitleXmlAreaNTA { get => _TitleXmlAreaNTA; set => _TitleXmlAreaNTA = value; }
    public string TitleXmlAreaStandard { get => _TitleXmlAreaStandard; set => _TitleXmlAreaStandard = value; }
    public string TakeValueFromColumnName { get => _TakeValueFromColumnName; set => _TakeValueFromColumnName = value; }
    public string TakeValueFromColumnCode { get => _TakeValueFromColumnCode; set => _TakeValueFromColumnCode = value; }
    public string TakeValueFromColumnDescription { get => _TakeValueFromColumnDescription; set => _TakeValueFromColumnDescription = value; }
    public List<ACParameterInfo> OtherParametersList { get => _OtherParametersList; set => _OtherParametersList = value; }
    public string ClassListUrl { get => _ClassListUrl; set => _ClassListUrl = value; }

    public PolygonCollection PolygonCollectionBRA { get => _PolygonCollectionBRA; set => _PolygonCollectionBRA = value; }
    public PolygonCollection PolygonCollectionBTA { get => _PolygonCollectionBTA; set => _PolygonCollectionBTA = value; }
    public PolygonCollection PolygonCollectionNTA { get => _PolygonCollectionNTA; set => _PolygonCollectionNTA = value; }
    public PolygonCollection PolygonCollectionAreaStandard { get => _PolygonCollectionAreaStandard; set => _PolygonCollectionAreaStandard = value; }

    public ACRoom()
    {
      // Code can add polygons to a new room without assigning a collection first; the public
      // setters can still replace these with null.
      PolygonCollectionBRA = new PolygonCollection();
      PolygonCollectionBTA = new PolygonCollection();
      PolygonCollectionNTA = new PolygonCollection();
      PolygonCollectionAreaStandard = new PolygonCollection();

      OtherParametersList = new List<ACParameterInfo>();
    }
  }
}
