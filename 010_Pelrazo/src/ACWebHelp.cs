/*
 * Revit command that opens a fixed help web page through the system's default handler and reports
 * success, ignoring the command data and selected elements.
 */
using Autodesk.Revit.Attributes;

namespace Pelrazo
{
    using Autodesk.Revit.DB;
    using Autodesk.Revit.UI;
    using System.Diagnostics;

    [Transaction( TransactionMode.Manual )]
    [Regeneration( RegenerationOption.Manual )]
    [Journaling( JournalingMode.NoCommandData )]
    public class ACWebHelp : IExternalCommand
    {
        public Result Execute( ExternalCommandData pExternalCommandData, ref string message, ElementSet pElements )
        {
            Process.Start("http://help.example/revit_help");

            return Result.Succeeded;
        }
    }
}
