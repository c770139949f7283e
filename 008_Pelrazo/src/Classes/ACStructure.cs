/*
 * Building node under a property, holding its floors, starting empty, with a fresh IdRevit from
 * ACHelper.
 */
using System.Collections.Generic;

namespace Pelrazo.Classes
{
  public class ACStructure : ACGeneral
  {
    private List<ACFloor> _Floors;

    public List<ACFloor> Floors { get => _Floors; set => _Floors = value; }

    public ACStructure()
    {
      IdRevit = ACHelper.GetNewIdString();
      Floors = new List<ACFloor>();
    }
  }
}
