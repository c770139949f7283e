/*
 * Revit application entry point that builds the add-in's ribbon at startup. It creates a named tab
 * and adds one panel titled with ACHelper.ProjectName. The panel holds seven push buttons, each
 * bound by full class name to a command type loaded from this assembly's file. Each button uses
 * one embedded bitmap, converted to a WPF BitmapSource, as its large image, small image and
 * tooltip image. Shutdown does nothing and just reports success.
 */
using Autodesk.Revit.UI;
using System;
using System.Windows;
using System.Windows.Media.Imaging;
using System.Windows.Interop;

namespace Pelrazo
{
    // Attributes are used to describe add-in to Revit in a persistent way
    [Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)]
    [Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)]
    [Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)]
    public class Ribbon : IExternalApplication
    {
        /// <summary>
        /// The tab and the panel share this name, so CreateRibbonPanel below places the panel on
        /// the tab that OnStartup creates.
        /// </summary>
        const string _kRibbonName = "Pelrazo Toolbox för Revit";

        public Result OnStartup(UIControlledApplication pControlledApplication)
        {
            // can throw an exception on the older product.
            try
            {
                // Any exception is swallowed here, so AddCommands still runs after this attempt
                // and startup always reports success.
                pControlledApplication.CreateRibbonTab(_kRibbonName);
            }
            catch
            {
            }

            AddCommands(pControlledApplication);
            return Result.Succeeded;
        }

        private void AddCommands(UIControlledApplication pControlledApplication)
        {
            String commandName = "";
            RibbonPanel ribbonPanel = null;
            PushButtonData pushButtonData = null;
            // Revit loads each button's command from this assembly path, so every class-name
            // string below must match a type name, namespace included, in this assembly.
            String dllLocationPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
            ribbonPanel = pControlledApplication.CreateRibbonPanel(_kRibbonName, ACHelper.ProjectName);

            //SIS Area - BRA
            commandName = "SIS Area - BRA";
            // The first argument is the button's internal name and must be unique within the
            // panel. The second is the visible label, and the last is the command class Revit
            // instantiates on click.
            pushButtonData = new PushButtonData("SIS_Area_BRA", commandName, dllLocationPath, "Pelrazo.ACCommandSISAreaBRA");
            AddPushButtonDataToPanel(commandName, Properties.Resources.bra, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //SIS Area - BTA
            commandName = "SIS Area - BTA";
            pushButtonData = new PushButtonData("SIS_Area_BTA", commandName, dllLocationPath, "Pelrazo.ACCommandSISAreaBTA");
            AddPushButtonDataToPanel(commandName, Properties.Resources.bta, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //SIS Area - NTA
            commandName = "SIS Area - NTA";
            pushButtonData = new PushButtonData("SIS_Area_NTA", commandName, dllLocationPath, "Pelrazo.ACCommandSISAreaNTA");
            AddPushButtonDataToPanel(commandName, Properties.Resources.nta, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //Update Area Values to rooms
            commandName = "Update Area Values\nto rooms";
            // The "\n" in the label splits the button text onto two lines.
            pushButtonData = new PushButtonData("Update_AREA_VALUES_TO_ROOMS", commandName, dllLocationPath, "Pelrazo.ACCommandUpdateAreaValuesToRooms");
            AddPushButtonDataToPanel(commandName, Properties.Resources.help, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //Recreate areas & populate info to rooms
            commandName = "Re-create Areas &\npopulate info. to rooms";
            pushButtonData = new PushButtonData("RECREATE_AREA_INFO", commandName, dllLocationPath, "Pelrazo.ACCommandRePopulateAreaInfo");
            AddPushButtonDataToPanel(commandName, Properties.Resources.recreate_areas, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //Remove areas boundary lines
            commandName = "Remove Areas &\nBoundary Lines";
            pushButtonData = new PushButtonData("REMOVE_AREAS_BOUNDARY_LINES", commandName, dllLocationPath, "Pelrazo.ACCommandRemoveAreaBoundaryLines");
            AddPushButtonDataToPanel(commandName, Properties.Resources.remove_areas, pushButtonData, ribbonPanel);
            ribbonPanel.AddSeparator();

            //Help
            commandName = "Help";
            // Help is the last button, so no separator follows it.
            pushButtonData = new PushButtonData("HELP", commandName, dllLocationPath, "Pelrazo.ACWebHelp");
            AddPushButtonDataToPanel(commandName, Properties.Resources.help, pushButtonData, ribbonPanel);
        }

        private void AddPushButtonDataToPanel(String commandName, System.Drawing.Bitmap pBitmapImage, PushButtonData pPushButtonData, RibbonPanel pRibbonPanel)
        {
            // Each button is added and then styled, so the image and tooltip settings apply to the
            // button now on the panel.
            PushButton pushButton = pRibbonPanel.AddItem(pPushButtonData) as PushButton;
            // The System.Drawing bitmap must become a WPF image through its GDI handle. It is
            // converted once and the result is reused for all three image slots.
            pushButton.LargeImage = GetImage(pBitmapImage.GetHbitmap());
            pushButton.Image = pushButton.LargeImage;
            pushButton.ToolTip = commandName;
            pushButton.ToolTipImage = pushButton.LargeImage;
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }

        /// <summary>
        /// Creates a BitmapSource from a GDI bitmap handle. IntPtr.Zero passes no palette,
        /// Int32Rect.Empty takes the whole bitmap, and FromEmptyOptions keeps the source size.
        /// </summary>
        BitmapSource GetImage(IntPtr intPtr)
        {
            BitmapSource bitmapSource = Imaging.CreateBitmapSourceFromHBitmap(intPtr, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
            return bitmapSource;
        }
    }
}
