/*
 * Imports data from an XML file the user picks. After storing the command data and passing the
 * license check, the command shows a file dialog and passes the chosen path to
 * ACImporter.ImportData.
 */
namespace Pelrazo.Commands
{
    using System;
    using Pelrazo.Classes;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;


    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandImportFi2XML : Autodesk.Revit.UI.IExternalCommand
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

                System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog();
                openFileDialog.Title = "Select an xml file to import";
                openFileDialog.Filter = "xml files | *.xml";
                // Closing the dialog without choosing a file ends the command as Cancelled. The
                // license exit above returns Succeeded instead.
                if (openFileDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK) return Autodesk.Revit.UI.Result.Cancelled;

                new ACImporter().ImportData(openFileDialog.FileName);
            }
            catch (Exception ex)
            {
                ACHelper.ShowExceptionInfo(ex);
                // Any error from the import is shown, and the command ends as Cancelled.
                return Autodesk.Revit.UI.Result.Cancelled;
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }
    }
}
