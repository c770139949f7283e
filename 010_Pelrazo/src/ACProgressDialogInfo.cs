/*
 * Drives an existing progress bar, message label and cancel button, keeping the fill as a
 * fractional percentage from 0 to 100. InitializeProgressInfo must run first, since every other
 * method dereferences the controls it stores. A caller sets the step size with a ShowProgress
 * overload, calls IncreaseProgress once per unit of work, and ends with HideProgress. Each visible
 * change is followed by Application.DoEvents so the form repaints while work runs on the same
 * thread.
 */
namespace Pelrazo
{
    using System.Windows.Forms;

    public class ACProgressDialogInfo
    {
        #region Class Variables

        private ProgressBar mProgressBar;
        private Label mLblProgressInfo;
        private Button mBtnCancel;
        /// <summary>
        /// A double, so step counts that don't divide 100 still add up, e.g. 3 steps give 33.33
        /// each.
        /// </summary>
        private double mProgressIncrementValue;
        private double mProgressValue;

        #endregion //Class Variables

        public ACProgressDialogInfo()
        {
        }

        public void InitializeProgressInfo(ProgressBar pProgressBar, Label pLblProgressInfo, Button pBtnCancel)
        {
            ProgressBar = pProgressBar;
            LblProgressInfo = pLblProgressInfo;
            BtnCancel = pBtnCancel;
            ProgressBar.Minimum = 0;
            ProgressBar.Maximum = 100;
            HideProgress();
        }

        public void InitializeProgress()
        {
            // The bar starts one step in rather than at zero: with 4 increments it shows 25 at
            // once.
            ProgressValue = ProgressIncrementValue;
            ProgressBar.Value = (int)ProgressValue;
            Application.DoEvents();
        }

        public void IncreaseProgress()
        {
            BtnCancel.Focus();
            ProgressValue = ProgressValue + ProgressIncrementValue;
            // Values can pass the bar's Maximum of 100, so they are clamped: with the default 5,
            // the initial step plus 20 increases reach 105.
            ProgressBar.Value = ProgressValue > 100 ? 100 : (int)ProgressValue;
            System.Threading.Thread.Sleep(50);
            Application.DoEvents();
        }

        public void ShowProgress(string progressMessage)
        {
            ProgressIncrementValue = 5f;
            ShowProgressLocal(string.Concat(progressMessage, " Please wait!"));
        }

        public void ShowProgress(int nIncrements, string progressMessage)
        {
            if (nIncrements > 0)
            {
                // Spreads 100 percent over the count; zero or negative counts leave the label and
                // bar untouched.
                ProgressIncrementValue = 100.0 / nIncrements;
                ShowProgressLocal(progressMessage);
            }
        }

        private void ShowProgressLocal(string progressMessage)
        {
            LblProgressInfo.Text = progressMessage;
            InitializeProgress();
        }

        public void HideProgress()
        {
            ProgressBar.Value = 100;
            LblProgressInfo.Text = "";
            Application.DoEvents();
            ProgressBar.Value = 0;
        }

        #region Properties

        public ProgressBar ProgressBar
        {
            get { return mProgressBar; }
            set { mProgressBar = value; }
        }

        public Label LblProgressInfo
        {
            get { return mLblProgressInfo; }
            set { mLblProgressInfo = value; }
        }

        public Button BtnCancel
        {
            get { return mBtnCancel; }
            set { mBtnCancel = value; }
        }

        public double ProgressIncrementValue
        {
            get { return mProgressIncrementValue; }
            set { mProgressIncrementValue = value; }
        }

        public double ProgressValue
        {
            get { return mProgressValue; }
            set { mProgressValue = value; }
        }

        #endregion //Properties
    }
}
