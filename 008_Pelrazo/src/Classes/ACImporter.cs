/*
 * Imports room data from an Fi2XML file into the open Revit model and records the run in a log
 * file next to the XML. ImportData gets the plans from ACXmlReader and checks that the first
 * plan's floor exists as a level. It creates that plan's parameters in the model and sets them on
 * elements other than rooms. It then writes each plan's values to its matching room inside one
 * transaction.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace Pelrazo.Classes
{
    public class ACImporter
    {
        private string _LogFilePathFile = "";

        public ACImporter()
        {
        }

        public void ImportData(string xmlPathFile)
        {
            var lFilePath = Path.GetDirectoryName(xmlPathFile);
            var lFileName = Path.GetFileNameWithoutExtension(xmlPathFile);

            // For example, 'plans\A.xml' gives 'plans\A_Fi2Xml Import LogFile.log'. The old file
            // is deleted first because WriteLogFile only appends.
            _LogFilePathFile = lFilePath + "\\" + lFileName + "_Fi2Xml Import LogFile.log";

            if (File.Exists(_LogFilePathFile))
            {
                File.Delete(_LogFilePathFile);
            }

            StartLogFileProcess();

            ACXmlReader lXmlReader = new ACXmlReader();
            var lXmlPlansFiltered = lXmlReader.IsValidXMLAvailableGetXmlPlans(xmlPathFile);

            if (lXmlPlansFiltered == null || lXmlPlansFiltered.Count == 0)
            {
                return;
            }

            var lXmlPlanFirst = lXmlPlansFiltered.FirstOrDefault();

            var lLevels = ACHelper.GetAllLevels();
            // Only the first plan's floor title is checked, and only against level names.
            var lIsFloorExistInModel = lLevels.Exists(l => l.Name == lXmlPlanFirst.FloorTitle);
            if (!lIsFloorExistInModel)
            {
                var lMessage = "Plan '" + lXmlPlanFirst.FloorTitle + "' does not exist in current model!";
                ACHelper.ShowMessageExclamation(lMessage);
                WriteLogFile(lMessage);
                FinishLogFileProcess(false);
                return;
            }

            // Parameter names and the values set on elements other than rooms come from the first
            // plan alone.
            var lParameters = FillAndGetParametersValuesFromXmlPlan(lXmlPlanFirst);
            var lParamManager = new ACParametersManager(ACApplication.UIDocument);

            lParamManager.AddParametersToModelOrProject(lParameters);
            lParamManager.UpdateParametersValuesToModelOtherThanRooms(lParameters);

            var lAllRooms = ACHelper.GetAllRooms();
            bool lIsAllRoomsExist = true;

            using (Transaction lTransaction = new Transaction(ACApplication.Document, "Add Parameters"))
            {
                lTransaction.Start();

                foreach (var lXmlPlan in lXmlPlansFiltered)
                {
                    // A room matches when its Number equals the plan's RoomCode, and the first
                    // match is used; unmatched plans are logged and skipped, and they suppress the
                    // success line in the log.
                    var lRoom = lAllRooms.FirstOrDefault(r => r.Number == lXmlPlan.RoomCode);
                    if (lRoom == null)
                    {
                        WriteLogFile("Room '" + lXmlPlan.RoomCode + "' does not exist in current model!");
                        lIsAllRoomsExist = false;
                        continue;
                    }
                    var lParams = FillAndGetParametersValuesFromXmlPlan(lXmlPlan);
                    lParamManager.UpdateParametersValuesToRoomInModel(lRoom, lParams, lTransaction);
                }

                lTransaction.Commit();
            }

            ACHelper.ShowMessageInformation("Parameters have been added.");
            FinishLogFileProcess(lIsAllRoomsExist);
        }

        private List<ACParameterInfo> FillAndGetParametersValuesFromXmlPlan(ACXmlPlan pXmlPlan)
        {
            var lParameters = new List<ACParameterInfo>();
            // Yields one parameter for each public property of ACXmlPlan, named by its XmlElement
            // name. Each property must carry that attribute and hold a string; otherwise the
            // lookup returns null or the cast throws.
            foreach (var lProperty in typeof(ACXmlPlan).GetProperties())
            {
                var lElement = (XmlElementAttribute)Attribute.GetCustomAttribute(lProperty, typeof(XmlElementAttribute));
                lParameters.Add(new ACParameterInfo() { ParameterName = lElement.ElementName, ParameterValue = (string)lProperty.GetValue(pXmlPlan) });
            }
            return lParameters;
        }

        #region Operations To Log File

        private void StartLogFileProcess()
        {
            WriteLogFile("Process started at '" + DateTime.Now + "'");
            WriteLogFile(" ");
        }

        public void WriteLogFile(string value)
        {
            // Opens the file, appends one line and closes it on each call; any error is swallowed
            // so logging never stops the import.
            try
            {
                TextWriter tw = new StreamWriter(_LogFilePathFile, true);
                tw.WriteLine(value);
                tw.Close();
            }
            catch { }
        }

        private void FinishLogFileProcess(bool isAllRoomsExist)
        {
            if (isAllRoomsExist)
            {
                WriteLogFile(" ");
                WriteLogFile("All data imported successfully.");
            }
            WriteLogFile(" ");
            WriteLogFile("Process ended at '" + DateTime.Now + "'");

            // Hands the log path to Process.Start so the finished log is opened for the user.
            Process.Start(_LogFilePathFile);
        }

        #endregion Operations To Log File
    }
}
