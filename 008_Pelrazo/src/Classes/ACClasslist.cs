/*
 * Pairs a class list URL, set by the constructor, with a display string that stays null until a
 * caller assigns it.
 */
namespace Pelrazo.Classes
{
  public class ACClasslist
  {
    private string _ClasslistUrl;
    private string _DisplayString;

    public string ClasslistUrl { get => _ClasslistUrl; set => _ClasslistUrl = value; }
    public string DisplayString { get => _DisplayString; set => _DisplayString = value; }

    public ACClasslist(string pClasslistUrl)
    {
      ClasslistUrl = pClasslistUrl;
    }
  }
}
