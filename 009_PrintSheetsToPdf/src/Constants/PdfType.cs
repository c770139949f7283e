/*
 * Which sheet the print loop is handling; None precedes a run.
 */
namespace PrintSheetsToPdf.Constants
{
    public enum PdfType
    {
        PdfTypeNone,
        PdfType2D,
        PdfType3D
    }
}
