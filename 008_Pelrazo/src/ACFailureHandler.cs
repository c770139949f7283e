/*
 * Sets up a Revit transaction so that its failures are handled without dialogs. Warnings are
 * deleted and processing continues. The first failure that is not a warning makes the transaction
 * roll back. Add builds a new handler each time it is called and attaches it to the transaction's
 * failure options. PreprocessFailures runs when Revit processes the transaction's failures. It
 * leaves the text and severity of the last message it read in the handler's two properties.
 */
using Autodesk.Revit.DB;
using System.Collections.Generic;

namespace Pelrazo
{
    public class ACFailureHandler : IFailuresPreprocessor
    {
        /// <summary>
        /// Text of the last failure message read, or "Unknown Error" when its description could not
        /// be read; empty until a failure is processed.
        /// </summary>
        public string ErrorMessage { get; set; }
        /// <summary>
        /// Severity name of the last failure whose severity could be read, such as "Warning".
        /// </summary>
        public string ErrorSeverity { get; set; }

        public ACFailureHandler()
        {
            this.ErrorMessage = "";
            this.ErrorSeverity = "";
        }

        /// <summary>
        /// The handler instance is created here and not returned, so the caller cannot read its
        /// ErrorMessage afterwards. Clearing after rollback drops pending failures once the
        /// transaction is rolled back.
        /// </summary>
        public static void Add(Transaction pTransaction)
        {

            FailureHandlingOptions OpFailure = pTransaction.GetFailureHandlingOptions();
            ACFailureHandler failuresPreprocessor = new ACFailureHandler();
            OpFailure.SetFailuresPreprocessor(failuresPreprocessor);
            OpFailure.SetClearAfterRollback(true);
            pTransaction.SetFailureHandlingOptions(OpFailure);

        }

        /// <summary>
        /// Example: messages [warning, error] lead to the warning being deleted, then
        /// ProceedWithRollBack with the error's text and severity left in the properties. Messages
        /// [warning, warning] are both deleted, and the result is Continue.
        /// </summary>
        public FailureProcessingResult PreprocessFailures(FailuresAccessor failuresAccessor)
        {

            IList<FailureMessageAccessor> failureMessages;
            failureMessages = failuresAccessor.GetFailureMessages();
            
            FailureDefinitionId failureId;
            FailureSeverity severity;
            foreach (FailureMessageAccessor msgAcc in failureMessages)
            {
                failureId = msgAcc.GetFailureDefinitionId();
                // Reading the description is guarded separately, so a message without readable
                // text still gets its severity checked.
                try { this.ErrorMessage = msgAcc.GetDescriptionText(); } catch { this.ErrorMessage = "Unknown Error"; }
                // If reading the severity or deleting the warning throws, the message is skipped
                // and the loop moves on to the next one.
                try
                {
                    severity = msgAcc.GetSeverity();
                    this.ErrorSeverity = severity.ToString();
                    if (severity == FailureSeverity.Warning)
                    {
                        failuresAccessor.DeleteWarning(msgAcc);
                    }
                    else
                    {
                        return FailureProcessingResult.ProceedWithRollBack;
                    }
                }
                catch
                {
                }
            }
            
            return FailureProcessingResult.Continue;
        }


        

    }
}
