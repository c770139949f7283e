/*
 * Floor node under a structure, holding its rooms; it starts with an empty room list and
 * IsProjectNorth set to true.
 */
using System.Collections.Generic;

namespace Pelrazo.Classes
{
  public class ACFloor : ACGeneral
  {
    private List<ACRoom> _Rooms;
    private bool _IsProjectNorth;

    public List<ACRoom> Rooms { get => _Rooms; set => _Rooms = value; }
    public bool IsProjectNorth { get => _IsProjectNorth; set => _IsProjectNorth = value; }

    public ACFloor()
    {
      Rooms = new List<ACRoom>();
      IsProjectNorth = true;
    }
  }
}
