/*
 * Registers a Revit external application that, at startup, makes sure the ribbon tab exists, adds
 * a panel titled with ACHelper.ProjectName, and places one button on it. The button is bound by
 * assembly path and full class name to CommandPrintSheetsToPdf, so Revit loads and runs that
 * command when it is clicked. The button's bitmap comes from the project resources and is
 * converted from a GDI handle into a WPF image. That image serves as the large image, the small
 * image and the tooltip image. Shutdown does nothing.
 */
using Autodesk.Revit.Attributes;

using Autodesk.Revit.UI;
using System;
using System.Reflection;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace PrintSheetsToPdf
{
    [Regeneration(RegenerationOption.Manual)]
    [Transaction(TransactionMode.Manual)]
    [Journaling(JournalingMode.NoCommandData)]
    public class ACRibbon : IExternalApplication
    {
        private const string _kRibbonName = "Pelrazo Toolbox för Revit";

        public Result OnStartup(UIControlledApplication pControlledApplication)
        {
            // CreateRibbonTab throws when a tab of that name already exists, so the exception is
            // ignored and the panel is added to the existing tab.
            try
            {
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
            string commandName = "";
            PushButtonData pPushButtonData = null;
            string assemblyPath = System.Reflection.Assembly.GetExecutingAssembly().Location;

            // The panel goes into the tab named by _kRibbonName, so it can appear next to other
            // panels that use the same tab.
            RibbonPanel pRibbonPanel = pControlledApplication.CreateRibbonPanel(_kRibbonName, ACHelper.ProjectName);

            commandName = "Print Sheets";
            // The last argument must be the exact namespace-qualified class name in this assembly,
            // because Revit uses it to load the command when the button is clicked.
            pPushButtonData = new PushButtonData(
                                "PrintSheetsToPdf",
                                commandName,
                                assemblyPath,
                                "PrintSheetsToPdf.Commands.CommandPrintSheetsToPdf");

            AddPushButtonDataToPanel(commandName, Properties.Resources.PrintSheetToPdf, pPushButtonData, pRibbonPanel);
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }

        private void AddPushButtonDataToPanel(string commandName, System.Drawing.Bitmap pBitmapImage, PushButtonData pPushButtonData, RibbonPanel pRibbonPanel)
        {
            PushButton pPushButton = pRibbonPanel.AddItem(pPushButtonData) as PushButton;
            // GetHbitmap gives a GDI bitmap handle, and GetImage turns it into the WPF
            // BitmapSource that ribbon images require.
            pPushButton.LargeImage = GetImage(pBitmapImage.GetHbitmap());
            pPushButton.Image = pPushButton.LargeImage;
            pPushButton.ToolTip = commandName;
            pPushButton.ToolTipImage = pPushButton.LargeImage;
        }

        private System.Windows.Media.Imaging.BitmapSource GetImage(IntPtr intPtr)
        {
            // An empty source rectangle converts the whole bitmap, and IntPtr.Zero means no
            // palette is passed.
            BitmapSource pBitmapSource = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                    intPtr,
                    IntPtr.Zero,
                    System.Windows.Int32Rect.Empty,
                    System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions());
            return pBitmapSource;
        }
    }
}
