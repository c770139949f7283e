/*
 * Drives a WinForms progress bar and label on a 0–100 scale. A ShowProgress overload sets the
 * per-step increment and counts the first step, each IncreaseProgress adds one increment, and
 * HideProgress resets the bar. Application.DoEvents after each update lets the form repaint while
 * work runs on the UI thread. InitializeProgressInfo must run first, because every other method
 * uses the bar and label it stores.
 */
using System.Windows.Forms;

namespace Pelrazo.Classes 
{
    public class ACProgressInfo
    {
        #region Data members
        public ProgressBar ProgressBar { get; set; }
        public Label LblProgressInfo { get; set; }
        public double ProgressIncrementValue { get; set; }
        public double ProgressValue{ get; set;}
        #endregion

        #region Constructors & destructors
        public ACProgressInfo()
        { 
        }
        #endregion

        #region Methods
        public void InitializeProgressInfo(ProgressBar pProgressBar, Label pLblProgressInfo)
        {
            ProgressBar = pProgressBar;
            LblProgressInfo = pLblProgressInfo;
            ProgressBar.Minimum = 0;
            ProgressBar.Maximum = 100;
            HideProgress();
        } 
        public void InitializeProgress()
        {
            ProgressValue = ProgressIncrementValue;
            ProgressBar.Value = (int) ProgressValue;
            Application.DoEvents();
        } 
        public void IncreaseProgress()
        {
            ProgressValue = ProgressValue + ProgressIncrementValue;
            // Capped at 100 because extra calls can overshoot; with an increment of 33.33 a fourth
            // step would give 133.
            ProgressBar.Value = ProgressValue > 100 ? 100 : (int) ProgressValue;
            Application.DoEvents();
        }
        public void ShowProgress(string progressMessage)
        {
            // Fixed 5% steps: the bar starts at 5 and becomes full after 19 more increments.
            ProgressIncrementValue = 5; 
            ShowProgressLocal(progressMessage + " Please wait!");
        }
        /// <summary>
        /// For n steps the increment is 100/n and the first step is shown at once; n=4 shows 25,
        /// then 50, 75 and 100. An n of zero or less changes nothing, not even the label.
        /// </summary>
        public void ShowProgress(int nIncrements, string progressMessage)
        {
            if (nIncrements>0)
            {
                ProgressIncrementValue = 100.0/nIncrements;
                ShowProgressLocal(progressMessage);
            }
        }
        private void ShowProgressLocal(string progressMessage)
        {
            LblProgressInfo.Text = progressMessage;
            InitializeProgress();
        }
        public void ShowProgressMessage(string progressMessage)
        {
            LblProgressInfo.Text = progressMessage;
        }
        public  void HideProgress()
        {
            // The bar is shown full and repainted once before it is reset to zero.
            ProgressBar.Value = 100;
            LblProgressInfo.Text = ""; 
            Application.DoEvents();
            ProgressBar.Value = 0; 
        }
        #endregion
    }
}
