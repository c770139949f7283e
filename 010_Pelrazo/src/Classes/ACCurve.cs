/*
 * A two-point curve that can be a straight line or a three-point arc, kept together with the Revit
 * Curve built from those points. Callers set StartPoint and EndPoint, plus MidPointOfArc for arcs,
 * then call UpdateCurveUsingPoints to rebuild Curve. The offset and lengthen helpers work only on
 * the line's XY direction and return new line curves.
 */
using System;

namespace Pelrazo.Classes
{
    public class ACCurve
    {
        #region Setters and Getters

        private Autodesk.Revit.DB.Curve _curve; // Revit curve
        public Autodesk.Revit.DB.Curve Curve { get { return _curve; } set { _curve = value; } }

        private Autodesk.Revit.DB.XYZ _startPoint; // Revit startpoint
        public Autodesk.Revit.DB.XYZ StartPoint { get { return _startPoint; } set { _startPoint = value; } }

        private Autodesk.Revit.DB.XYZ _endPoint; // Revit endpoint
        public Autodesk.Revit.DB.XYZ EndPoint { get { return _endPoint; } set { _endPoint = value; } }

        private Autodesk.Revit.DB.XYZ _midPointOfArc; // Revit midpoints of arcs
        public Autodesk.Revit.DB.XYZ MidPointOfArc { get { return _midPointOfArc; } set { _midPointOfArc = value; } }

        private bool _isLineSegment; // If true, this is a straight line segment
        public bool IsLineSegment { get { return _isLineSegment; } set { _isLineSegment = value; } }

        /// <summary>
        /// These derived values read StartPoint and EndPoint, not Curve, so they are only current
        /// once the points have been set.
        /// </summary>
        public Autodesk.Revit.DB.XYZ MidPointOfLine { get { return StartPoint.MidPointTo(EndPoint); } }
        public double AngleInRadiansOfLine { get { return StartPoint.AngleInRadiansTo(EndPoint); } }
        public double DistanceXYOfLine { get { return StartPoint.DistanceXYto(EndPoint); } }

        #endregion

        public ACCurve()
        {
            Initialize();
        }

        public ACCurve(bool isLineSegment)
        {
            Initialize();
            IsLineSegment = isLineSegment;
        }

        /// <summary>
        /// Until set, all points are at the origin and the curve counts as a straight line.
        /// </summary>
        private void Initialize()
        {
            StartPoint = Autodesk.Revit.DB.XYZ.Zero;
            EndPoint = Autodesk.Revit.DB.XYZ.Zero;
            MidPointOfArc = Autodesk.Revit.DB.XYZ.Zero;
            IsLineSegment = true;
        }

        /// <summary>
        /// Reads both end points of the given curve and flattens them to height z; MidPointOfArc
        /// and IsLineSegment are left as they are.
        /// </summary>
        public void UpdatePointsFromCurveOfLine(Autodesk.Revit.DB.Curve pCurve, double z)
        {
            Curve = pCurve;
            StartPoint = ACVersionHandler.GetEndPoint(Curve, 0).UpdateZGetPoint(z);
            EndPoint = ACVersionHandler.GetEndPoint(Curve, 1).UpdateZGetPoint(z);
        }

        /// <summary>
        /// Sets only Curve: the stored points and IsLineSegment are not updated to match.
        /// </summary>
        public void UpdateCurveUsingPointsOfArc(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.DB.XYZ pMidPointOfArc)
        {
            Curve = ACVersionHandler.GetArc(pStartPoint, pEndPoint, pMidPointOfArc);
        }

        public void UpdateCurveUsingPoints()
        {
            if (this.IsLineSegment) // line segment
            {
                this.Curve = Pelrazo.ACHelper.CreateNewLine(StartPoint, EndPoint);
            }
            else // arc
            {
                this.Curve = ACVersionHandler.GetArc(StartPoint, EndPoint, MidPointOfArc);
            }
        }

        /// <summary>
        /// Shifts the line sideways by offset. The first side is +90° from the line's direction,
        /// which is to the left when looking from start to end. Example: (0,0)-(10,0) with offset 1
        /// on the first side gives (0,1)-(10,1).
        /// </summary>
        public ACCurve GetOffsetCurveOfLine(double offset, bool isFirstSide)
        {
            double angleInRad = AngleInRadiansOfLine;
            if (isFirstSide)
                angleInRad += Math.PI / 2.0;
            else
                angleInRad -= Math.PI / 2.0;

            // A new ACCurve defaults to a line segment, so the result is always rebuilt as a line,
            // even when this curve is an arc.
            ACCurve newCurve = new ACCurve();

            newCurve.StartPoint = StartPoint.PolarPointXY(angleInRad, offset);
            newCurve.EndPoint = EndPoint.PolarPointXY(angleInRad, offset);
            newCurve.UpdateCurveUsingPoints();

            return newCurve;
        }

        /// <summary>
        /// Example: (0,0)-(10,0) with a change of 1 gives (-1,0)-(11,0) when increasing, which is
        /// 12 long, or (1,0)-(9,0) when decreasing, which is 8 long.
        /// </summary>
        public ACCurve GetCurveByChangingLengthOnBothSidesOfLine(double lengthChangeEachSide, bool isIncrease)
        {
            double angleInRad = AngleInRadiansOfLine;

            if (isIncrease)
                lengthChangeEachSide = -lengthChangeEachSide;

            ACCurve newCurve = new ACCurve();

            newCurve.StartPoint = StartPoint.PolarPointXY(angleInRad, lengthChangeEachSide);
            newCurve.EndPoint = EndPoint.PolarPointXY(angleInRad, -lengthChangeEachSide);
            newCurve.UpdateCurveUsingPoints();

            return newCurve;
        }
    }
}
