/*
 * Builds one ACClasslist per distinct class list named by the room parameters of an
 * ACXmlParameters, each labelled with the titles of the parameters that use it.
 */
using System.Collections.ObjectModel;
using System.Linq;

namespace Pelrazo.Classes
{
  public class ACClasslistCollection : ObservableCollection<ACClasslist>
  {
    public ACClasslistCollection()
    {
    }

    public void AddACClasslistCollectionfromXmlParameters(ACXmlParameters pACXmlParameters)
    {
      // Keeps room-category parameters (matched upper-cased) that have both a class list and a
      // source column; the groups follow the order in which each class list first appears.
      var GroupedByClasslist = pACXmlParameters.XmlParametersList
                      .Where(p => (p.Category.ToUpper() == ACHelper.kCategoryUpperRooms) && p.ClassList != "" && p.TakeValueFromColumn != "")
                      .Select(p => new { p, name = p.Title })
                      .GroupBy(c => c.p.ClassList, (key, g) => new { Classlist = key, TitlesList = g.Select(s => s.name).ToList() });
      ACClasslist classlist;
      foreach (var item in GroupedByClasslist)
      {
        classlist = new ACClasslist(item.Classlist);
        foreach (var titleItem in item.TitlesList)
        { 
          classlist.DisplayString = classlist.DisplayString + titleItem + ", ";
        }
        // Cuts the last ", ", e.g. "Area, Name, " becomes "Area, Name"; every group has a title,
        // so at least two characters exist.
        classlist.DisplayString = classlist.DisplayString.Substring(0, classlist.DisplayString.Length - 2);
        classlist.DisplayString = classlist.DisplayString + " (" + classlist.ClasslistUrl + ")";
        Add(classlist);
      }
    }
  }
}
