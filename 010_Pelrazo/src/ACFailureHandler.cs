/*
 * Plugs into a Revit transaction as its failure preprocessor. Warnings are deleted so the
 * transaction can go on, and any more serious failure makes it roll back. The description and
 * severity of the last failure looked at are kept in ErrorMessage and ErrorSeverity.
 */
using System.Collections.Generic;
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Plumbing = Autodesk.Revit.DB.Plumbing;
using Structure = Autodesk.Revit.DB.Structure;
using Drawing = System.Drawing;
using Expressions = System.Linq.Expressions;

namespace Pelrazo
{
    public class ACFailureHandler : IFailuresPreprocessor
    {
        #region Setters and Getters

        private string _errorMessage;
        public string ErrorMessage { get { return _errorMessage; } set { _errorMessage = value; } }

        private string _errorSeverity;
        public string ErrorSeverity { get { return _errorSeverity; } set { _errorSeverity = value; } }

        #endregion

        #region Constructors

        public ACFailureHandler()
        {
            ErrorMessage = "";
            ErrorSeverity = "";
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Call this before committing: it attaches a new handler to the transaction's failure
        /// options. The caller gets no reference to that handler, so its ErrorMessage and
        /// ErrorSeverity cannot be read back afterwards.
        /// </summary>
        public static void Add(Transaction pTransaction)
        {
            FailureHandlingOptions failureHandlingOptions = pTransaction.GetFailureHandlingOptions();
            ACFailureHandler failureHandler = new ACFailureHandler();
            failureHandlingOptions.SetFailuresPreprocessor(failureHandler);
            // Failure messages are cleared once the rollback is done.
            failureHandlingOptions.SetClearAfterRollback(true);
            pTransaction.SetFailureHandlingOptions(failureHandlingOptions);
        }

        #endregion

        /// <summary>
        /// Handles messages in order. A failure that is not a warning ends the loop at once with a
        /// rollback, so any later messages are not looked at.
        /// </summary>
        public FailureProcessingResult PreprocessFailures(FailuresAccessor failuresAccessor)
        {
            IList<FailureMessageAccessor> failureList = failuresAccessor.GetFailureMessages();
            FailureDefinitionId failID;
            FailureSeverity failureSeverity;
            foreach (FailureMessageAccessor failure in failureList)
            {
                failID = failure.GetFailureDefinitionId();
                // If the description text cannot be read, a fixed text is used so ErrorMessage is
                // never left stale from an earlier failure.
                try { ErrorMessage = failure.GetDescriptionText(); }
                catch { ErrorMessage = "Unknown Error"; }

                try
                {
                    failureSeverity = failure.GetSeverity();
                    ErrorSeverity = failureSeverity.ToString();
                    if (failureSeverity == FailureSeverity.Warning)
                        failuresAccessor.DeleteWarning(failure);
                    else                    
                        return FailureProcessingResult.ProceedWithRollBack;
                }
                catch { }
            }

            // Reached only when every message was a warning, or its severity could not be read;
            // the list may also be empty.
            return FailureProcessingResult.Continue;
        }
    }
}
