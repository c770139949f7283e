/*
 * Shows the parameters XML file in Windows Explorer. After the license check, the command builds
 * the file's full path from the input folder and a fixed file name. It then opens Explorer with
 * that file selected, or reports that the file does not exist.
 */
namespace Pelrazo.Commands
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using Pelrazo.Classes;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandOpenInputPath : Autodesk.Revit.UI.IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData pExternalCommandData
            , ref string message
            , Autodesk.Revit.DB.ElementSet pElements)
        {
            ACApplication.ExternalCommandData = pExternalCommandData;

            try
            {
                #region Issue TimeLimited expired version

                ACLicenseManager wACLicManager = new ACLicenseManager();

                if (!wACLicManager.IsValidApplicationLicense_ElseShowMessageShowSettings()) return Autodesk.Revit.UI.Result.Succeeded;

                #endregion Issue TimeLimited expired version

                // The folder and the file name are joined with the platform separator, so a folder
                // that already ends in a separator yields a doubled one.
                string vFullXmlFilename = ACHelper.GetInputFilesPath() + System.IO.Path.DirectorySeparatorChar + ACHelper.PELRAZOPARAMETERSXML;

                if (!File.Exists(vFullXmlFilename))
                {
                    ACHelper.ShowMessageInformation("File '" + vFullXmlFilename + "' does not exist!");
                    return Autodesk.Revit.UI.Result.Succeeded;
                }

                // The /select, switch makes Explorer open the containing folder with this file
                // highlighted.
                Process.Start("explorer.exe", @"/select," + vFullXmlFilename);  
                
            }
            catch (Exception ex)
            {
 
                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }
    }
}
