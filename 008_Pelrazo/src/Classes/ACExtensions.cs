/*
 * Extension methods that convert Revit's feet-based lengths and areas to metric and back, plus
 * small XYZ point helpers for angles, distances, offsets and vertex conversion. The conversions
 * multiply or divide by fixed factors. The rounding variants use Math.Round, whose default rounds
 * midpoints to even. Every point helper returns a new XYZ or Vertex and leaves its input
 * unchanged.
 */
#region Namespaces
using System;
using Autodesk.Revit.DB;
using Galberix.Fi2express;
#endregion
namespace Pelrazo.Classes
{
    public static class ACExtensions
    {
        #region Constants
        /// <summary>
        /// 0.3048 m per foot is the exact length factor, and the millimetre factor is the same
        /// value times 1000.
        /// </summary>
        private const double FEET_TO_METERS = 0.304800;
        private const double FEET_TO_MILLIMETERS = 304.8;
        /// <summary>
        /// Both area factors are rounded, so the pair are not exact inverses: 1 m² → 10.7639 ft² →
        /// about 0.9999986 m².
        /// </summary>
        private const double SQUARE_FEET_TO_SQUARE_METERS = 0.092903;
        private const double SQUARE_METER_TO_SQUARE_FOOT = 10.7639;
        #endregion

        #region Doubles
        public static double FeetToMeter(this double feet)
        {
            return feet*FEET_TO_METERS;
        }
        public static double MeterToFeet(this double meter)
        {
            return meter / FEET_TO_METERS;
        }
        public static double FeetToMillimeter(this double feet)
        {
            return feet*FEET_TO_MILLIMETERS;
        }
        /// <summary>
        /// Example: 1.5 ft → 457.2 mm.
        /// </summary>
        public static double FeetToMillimeter2Digits(this double feet)
        {
            return Math.Round(feet*FEET_TO_MILLIMETERS, 2);
        }
        /// <summary>
        /// ToString uses the current culture, so the decimal separator can be a comma, for example
        /// "457,2 mm".
        /// </summary>
        public static string FeetToMillimeter2DigitsWithUnits(this double feet)
        {
            return Math.Round(feet*FEET_TO_MILLIMETERS, 2).ToString()+" mm";
        }
        public static double MillimeterToFeet(this double millimeter)
        {
            return millimeter / FEET_TO_MILLIMETERS;
        }
        public static double SquareFeetToSquareMeter(this double squareFeet)
        {
            return squareFeet*SQUARE_FEET_TO_SQUARE_METERS;
        }
        /// <summary>
        /// Example: 10 ft² → 0.92903 → 0.929.
        /// </summary>
        public static double SquareFeetToSquareMeter3Digits(this double squareFeet)
        {
            return Math.Round(squareFeet*SQUARE_FEET_TO_SQUARE_METERS, 3);
        }
        public static string SquareFeetToSquareMeter3DigitsWithUnits(this double squareFeet)
        {
            return Math.Round(squareFeet*SQUARE_FEET_TO_SQUARE_METERS, 3).ToString()+" m²";
        }
        public static double SquareMeterToSquareFoot(this double squareMeter)
        {
            return squareMeter*SQUARE_METER_TO_SQUARE_FOOT;
        }
        public static double ToRadians(this double degrees)
        {
            return degrees*(Math.PI/180);
        }
        public static double ToDegrees(this double radians)
        {
            return radians*(180/Math.PI);
        }
        public static double TwoDigits(this double value)
        {
            return Math.Round(value, 2);
        }
        #endregion

        #region Point
        public static XYZ Clone(this XYZ pPoint)
        {
            return new XYZ(pPoint.X, pPoint.Y, pPoint.Z);
        }        
        /// <summary>
        /// Only the X and Y differences reach Atan2, so Z is ignored. The result lies between -π
        /// and π; for example, (0,0) to (0,1) gives π/2.
        /// </summary>
        public static double AngleInRadiansTo(this XYZ pPoint1, XYZ pPoint2) // In XY-plane
        {
            var pointDiff = new XYZ(pPoint2.X - pPoint1.X, pPoint2.Y - pPoint1.Y, pPoint2.Z - pPoint1.Z);
            var rad = Math.Atan2(pointDiff.Y, pointDiff.X);
            return rad;
        }
        public static double AngleInDegreesTo(this XYZ pPoint1, XYZ pPoint2) // In XY-plane
        {
            var deg = pPoint1.AngleInRadiansTo(pPoint2) * (180 / Math.PI);
            return deg;
        }
        public static XYZ MidPointTo(this XYZ pPoint1, XYZ pPoint2)
        {
            return new XYZ((pPoint1.X + pPoint2.X) / 2, (pPoint1.Y + pPoint2.Y) / 2, (pPoint1.Z + pPoint2.Z) / 2);
        }  
        /// <summary>
        /// Horizontal distance only: (0,0,5) to (3,4,0) gives 5.
        /// </summary>
        public static double DistanceXYto(this XYZ pPoint1, XYZ pPoint2)
        { 
            return Math.Sqrt((pPoint2.Y - pPoint1.Y) * (pPoint2.Y - pPoint1.Y) + (pPoint2.X - pPoint1.X) * (pPoint2.X - pPoint1.X));
        } 
        public static double DistanceZto(this XYZ pPoint1, XYZ pPoint2)
        {
            return Math.Abs(pPoint1.Z - pPoint2.Z);
        } 
        /// <summary>
        /// The angle is measured counterclockwise from +X and Z is kept. From the origin, π/2 and 2
        /// give about (0, 2, 0), with a tiny nonzero X from the cosine.
        /// </summary>
        public static XYZ PolarPointXY(this XYZ pPoint, double angleInRad, double distance)
        {
            var px = pPoint.X + (distance * Math.Cos(angleInRad));
            var py = pPoint.Y + (distance * Math.Sin(angleInRad));
            return new XYZ(px, py, pPoint.Z);
        }   
        public static XYZ UpdateXGetPoint(this XYZ pPoint, double xValue)
        {
            return new XYZ(xValue, pPoint.Y, pPoint.Z);
        } 
        public static XYZ UpdateYGetPoint(this XYZ pPoint, double yValue)
        {
            return new XYZ(pPoint.X, yValue, pPoint.Z);
        } 
        public static XYZ UpdateZGetPoint(this XYZ pPoint, double zValue)
        {
            return new XYZ(pPoint.X, pPoint.Y, zValue);
        } 
        /// <summary>
        /// Coordinates are copied without unit conversion, so the vertex keeps the point's units.
        /// Unit is left null and Bulge is set to 0.
        /// </summary>
        public static Vertex GetVertex(this XYZ pPoint)
        {
            Vertex acVertex = new Vertex();
            acVertex.Unit = null;
            acVertex.Bulge = 0;
            acVertex.X = pPoint.X;
            acVertex.Y = pPoint.Y;
            acVertex.Z = pPoint.Z; 
            return acVertex;
        }

        #endregion
    }
}
