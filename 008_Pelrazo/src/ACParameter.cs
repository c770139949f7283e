/*
 * Holds one saved parameter value: the element it was read from, the category key, the parameter
 * name and the value as a string.
 */
using Autodesk.Revit.DB;

namespace Pelrazo 
{
  public class ACParameter 
  {
    private Element _Element;
    private string _Category;
    private string _Name;
    private string _Value;

    public Element Element { get => _Element; set => _Element = value; }
    public string Category { get => _Category; set => _Category = value; }
    public string Name { get => _Name; set => _Name = value; }
    public string Value { get => _Value; set => _Value = value; }
  }
}
