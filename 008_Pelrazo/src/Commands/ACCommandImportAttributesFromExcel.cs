/*
 * Opens the FrmImportXLParamVals form modally after storing the command data and checking the
 * license. A locked-file error is handled differently from other errors.
 */
namespace Pelrazo.Commands
{
    using System;
    using System.Windows.Forms;
    using Pelrazo.Classes;
    using Pelrazo.Forms;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandImportAttributesFromExcel : Autodesk.Revit.UI.IExternalCommand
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

                ImportParameters();
            }
            catch (Exception ex)
            {
                // The framework's message for a file held open by another process starts with this
                // text. Such an error shows just the message and ends as Succeeded, instead of
                // showing the full exception details.
                if (ex.Message.StartsWith("The process cannot access the file"))
                {
                    ACHelper.ShowMessageExclamation(ex.Message);
                    return Autodesk.Revit.UI.Result.Succeeded;
                }

                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        private void ImportParameters()
       {
        FrmImportXLParamVals wFrmImportXLParamVals = new FrmImportXLParamVals();
        // The form is shown modally, so ImportParameters returns only after it closes. Any
        // exception thrown there reaches the catch in Execute.
        wFrmImportXLParamVals.StartPosition = FormStartPosition.CenterParent;
        wFrmImportXLParamVals.ShowDialog();

        }

    }
}
