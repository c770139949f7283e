/*
 * Revit command that stores the shared command data, sets ACHelper.CurrentCommand to NTA, and
 * returns Succeeded or Cancelled according to ACHelper.IsValidKeyCreateArea alone.
 */
using System.Windows.Forms;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.UI;
using Pelrazo.Classes;

namespace Pelrazo
{
    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandSISAreaNTA : IExternalCommand
    {
        public Result Execute(ExternalCommandData pExternalCommandData, ref string message, Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;            
            // Set before the key check, so code that reads the shared CurrentCommand sees NTA;
            // FrmProgressBar also captions any command other than BRA or BTA as NTA.
            ACHelper.CurrentCommand = Command.NTA;
            return ACHelper.IsValidKeyCreateArea() ? Result.Succeeded : Result.Cancelled;
        }
    }
}
