/*
 * Top node: a property with its structures, which gets a fresh IdRevit from ACHelper after the
 * base defaults are set.
 */
using System.Collections.Generic;

namespace Pelrazo.Classes
{
  public class ACProperty : ACGeneral
  {
    private List<ACStructure> _Structures;

    public List<ACStructure> Structures { get => _Structures; set => _Structures = value; }

    public ACProperty()
    {
      IdRevit = ACHelper.GetNewIdString();
      Structures = new List<ACStructure>();
    }
  }
}
