/*
 * Limits interactive Revit picking to walls, rooms, doors and windows, and to references that
 * point at a face.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.UI;
using Galberix.Fi2express;
using Document = Autodesk.Revit.DB.Document;
using Element = Autodesk.Revit.DB.Element;

namespace Pelrazo.Classes
{
  public class ACElementsFilter : ISelectionFilter
  {
    private Document _Document = null;

    public ACElementsFilter(Document Document)
    {
      _Document = Document;
    }

    public bool AllowElement(Element pElement)
    {
      // Doors and windows are recognised by comparing the category's name string with "Doors" and
      // "Windows", not by a built-in category id.
      return (pElement is Wall
        || pElement is Room
        || pElement.Category != null && pElement.Category.Name == "Doors"
        || pElement.Category != null && pElement.Category.Name == "Windows");
    }

    public bool AllowReference(Reference pReference, XYZ point)
    {
      // A reference is allowed only when its geometry on the element is a Face; edges and points
      // are rejected.
      Element element = _Document.GetElement(pReference);
      GeometryObject geometryObject = element.GetGeometryObjectFromReference(pReference);
      return (geometryObject != null && geometryObject is Face);
    }
  }
}
