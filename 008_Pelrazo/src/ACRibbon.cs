/*
 * Adds this add-in's buttons to the Revit ribbon at startup. OnStartup makes sure the tab exists,
 * then AddCommands builds one panel on it and fills it with push buttons, each bound by full type
 * name to a command class in this assembly. AddPushButtonDataToPanel places each button and sets
 * its icon and tooltip, using GetImage to turn the embedded GDI bitmap resource into a WPF image.
 * Buttons appear in the order they are added, with separators between them.
 */
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using System.Drawing;
using System.Windows.Interop;
using System.Windows.Media.Imaging;
using System.Reflection;
using System;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace Pelrazo
{
    [TransactionAttribute(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    [Journaling(JournalingMode.UsingCommandData)]
    public class ACRibbon : IExternalApplication
    {
        /// <summary>
        /// Used both to create the tab and to place the panel on it, so the two calls always refer
        /// to the same tab.
        /// </summary>
        private const string _kRibbonName = "Pelrazo Toolbox för Revit";

        public Result OnStartup(UIControlledApplication pControlledApplication)
        {
            // Any exception from CreateRibbonTab, such as the one for a tab name already in use,
            // is ignored so the panel can still be added to the existing tab.
            try
            {
                pControlledApplication.CreateRibbonTab(_kRibbonName);
            }
            catch { }
            AddCommands(pControlledApplication);
            return Result.Succeeded;
        }

        private void AddCommands(UIControlledApplication pControlledApplication)
        {
            string lButtonName = "";
            PushButtonData lPushButtonData = null;
            // Path of this add-in's DLL; Revit loads from it the command class named in each
            // PushButtonData when that button is clicked.
            var lAssemblyLocation = Assembly.GetExecutingAssembly().Location;
            var lRibbonPanel = pControlledApplication.CreateRibbonPanel(_kRibbonName, Pelrazo.Classes.ACHelper.kProjectName);

            lButtonName = "License\nSettings";
            // The arguments are the internal button name (unique within the panel), the visible
            // label, the assembly path and the full name of the command class to run; the '\n' in
            // the label splits it over two lines.
            lPushButtonData = new PushButtonData("License_Settings", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandLicenseSettings");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.license, lPushButtonData, lRibbonPanel);
            // A separator follows every button except Help, which gets one only when the Test
            // button is added after it.
            lRibbonPanel.AddSeparator();

            lButtonName = "Export Fi2XML\n(View 006)";
            lPushButtonData = new PushButtonData("ExportFi2XML", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandExportFi2XML");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.export_xml, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Create\nParameters";
            lPushButtonData = new PushButtonData("Create_Parameters", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandCreateParams");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.create_parameters, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Create\nGUIDs";
            lPushButtonData = new PushButtonData("Create_GUIDs", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandCreateGUIDs");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.create_guids, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Open\nInput Path";
            lPushButtonData = new PushButtonData("Open_Input_Path", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandOpenInputPath");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.open_path, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Set Object\nAttributes";
            lPushButtonData = new PushButtonData("Set_Object_Attributes", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandSetObjectAttributes");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.set_attributes, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Import Attributes\nFrom Excel";
            lPushButtonData = new PushButtonData("Import_Attributes_From_Excel", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandImportAttributesFromExcel");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.import_from_excel, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Pelrazo Toolbox\nVersion";
            lPushButtonData = new PushButtonData("PelrazoToolboxVersion", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandToolboxVersion");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.help, lPushButtonData, lRibbonPanel);
            lRibbonPanel.AddSeparator();

            lButtonName = "Help";
            lPushButtonData = new PushButtonData("Help", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandHelp");
            AddPushButtonDataToPanel(lButtonName, Properties.Resources.help, lPushButtonData, lRibbonPanel);

            // The Test button is added only when ACHelper.IsDebug is true, and like the Version
            // and Help buttons it uses the help icon.
            if (Pelrazo.Classes.ACHelper.IsDebug)
            {
                lRibbonPanel.AddSeparator();

                lButtonName = "Test";
                lPushButtonData = new PushButtonData("Test", lButtonName, lAssemblyLocation, "Pelrazo.Commands.ACCommandSelectObjectTest");
                AddPushButtonDataToPanel(lButtonName, Properties.Resources.help, lPushButtonData, lRibbonPanel);
            }
        }

        /// <summary>
        /// AddItem's result is cast to PushButton because the data passed in is always
        /// PushButtonData. One converted image serves as the large icon, the small icon and the
        /// tooltip image, and the label text, line break included, is also the tooltip.
        /// </summary>
        private void AddPushButtonDataToPanel(string commandName, Bitmap pBitmapImage, PushButtonData pPushButtonData, RibbonPanel pRibbonPanel)
        {
            var lPushButton = pRibbonPanel.AddItem(pPushButtonData) as PushButton;
            lPushButton.LargeImage = GetImage(pBitmapImage.GetHbitmap());
            lPushButton.Image = lPushButton.LargeImage;
            lPushButton.ToolTip = commandName;
            lPushButton.ToolTipImage = lPushButton.LargeImage;
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }

        /// <summary>
        /// Converts a GDI HBITMAP handle into a WPF BitmapSource: IntPtr.Zero means no palette,
        /// Int32Rect.Empty takes the whole bitmap and FromEmptyOptions keeps its size.
        /// </summary>
        private BitmapSource GetImage(IntPtr intPtr)
        {
            BitmapSource lBitmapSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(intPtr, IntPtr.Zero, System.Windows.Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
            return lBitmapSource;
        }
    }
}
