/*
 * Creates parameters from an XML file the user chooses. Execute sets the shared state and checks
 * the license. ReadXmlAddParameters then asks for a file and deserializes it into ACXmlParameters.
 * It hands the result to ACParametersCreator inside one Revit transaction and finally tells the
 * user the outcome.
 */
namespace Pelrazo.Commands
{
    using System;
    using Pelrazo.Classes;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.UI;
    using System.Windows.Forms;

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACCommandCreateParams : Autodesk.Revit.UI.IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(ExternalCommandData pExternalCommandData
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

                ReadXmlAddParameters();
            }
            catch (Exception ex)
            {
 
                ACHelper.ShowExceptionInfo(ex);
            }

            return Autodesk.Revit.UI.Result.Succeeded;
        }

        private void ReadXmlAddParameters()
        {
            OpenFileDialog vOpenFileDialog = new OpenFileDialog();
            vOpenFileDialog.Title = "Select xml file to create parameters";
            vOpenFileDialog.Filter = "xml files | *.xml";
            vOpenFileDialog.FilterIndex = 0;
            vOpenFileDialog.RestoreDirectory = true;

            // Cancelling the dialog ends the command without any message.
            if (vOpenFileDialog.ShowDialog() != DialogResult.OK) return;

            string vFilename = vOpenFileDialog.FileName;

            // A null result means the file could not be read as parameters, so the method stops
            // before opening any transaction.
            ACXmlParameters wAcXmlParameters = ACHelper.DeserializeFromXmlForXmlParameters(vFilename);

            if (wAcXmlParameters == null)
            {
                ACHelper.ShowMessageInformation("Invalid xml file selected!:");
                return;
            }

            // Model changes in a manual-mode command need an open transaction. If CreateParameters
            // throws, Commit is never reached, and disposing the transaction rolls its changes
            // back before the exception reaches Execute.
            using (Transaction transaction = new Transaction(ACApplication.Document, "Create params"))
            {
                transaction.Start();

                ACParametersCreator wACParametersCreator = new ACParametersCreator();
                
                wACParametersCreator.CreateParameters(wAcXmlParameters, false);

                transaction.Commit();
            }

            // The message depends only on how many Parameter entries the file held, not on what
            // CreateParameters did with them. For example, a file with three entries always
            // reports success.
            if (wAcXmlParameters.XmlParametersList.Count > 0)
            {
                ACHelper.ShowMessageInformation("Parameters have been created successfully!");   
            }
            else
            {
                ACHelper.ShowMessageInformation("No parameter(s) has been created!");   
            }
            
        }
    }
}
