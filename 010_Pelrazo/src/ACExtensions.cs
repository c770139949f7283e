/*
 * Extension helpers for unit conversion and plane geometry on Revit XYZ points, plus a wall-length
 * measure that allows for joined walls. Every point helper builds and returns a new XYZ and leaves
 * its input unchanged. Angles and distances are measured in the XY plane only and ignore Z, except
 * DistanceZto.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Plumbing = Autodesk.Revit.DB.Plumbing;
using Structure = Autodesk.Revit.DB.Structure;
using Drawing = System.Drawing;
using Expressions = System.Linq.Expressions;

namespace Pelrazo
{
    public static class ACExtensions
    {
        /// <summary>
        /// Revit's internal length unit is feet, so these factors convert from feet: 1 ft = 0.3048
        /// m = 304.8 mm.
        /// </summary>
        private const double FEET_TO_METERS = 0.3048;
        private const double FEET_TO_MILLIMETERS = 304.8;

        public static double FeetToMeter(this double feet)
        {
            return feet * FEET_TO_METERS;
        }

        public static double MeterToFeet(this double meter)
        {
            return meter / FEET_TO_METERS;
        }

        public static double FeetToMillimeter(this double feet)
        {
            return feet * FEET_TO_MILLIMETERS;
        }

        public static double MillimeterToFeet(this double millimeter)
        {
            return millimeter / FEET_TO_MILLIMETERS;
        }

        public static double ToRadians(this double degrees)
        {
            return degrees * ( Math.PI / 180.0);
        }

        public static double ToDegrees(this double radians)
        {
            return radians * (180.0 / Math.PI);
        }

        public static XYZ Clone(this XYZ pPoint)
        {
            XYZ bPoint = new XYZ(pPoint.X, pPoint.Y, pPoint.Z);
            return bPoint;
        }

        /// <summary>
        /// Direction of the second point seen from the first, from Atan2 of the XY difference; the
        /// result lies in -π..π. For example, from (0,0) to (0,5) gives π/2, and from (0,0) to
        /// (-1,0) gives π.
        /// </summary>
        public static double AngleInRadiansTo(this XYZ pPoint1, XYZ pPoint2)
        {
            XYZ vector = new XYZ(pPoint2.X - pPoint1.X, pPoint2.Y - pPoint1.Y, pPoint2.Z - pPoint1.Z);
            double angleInRad = Math.Atan2(vector.Y, vector.X);
            return angleInRad;
        }

        public static double AngleInDegreesTo(this XYZ pPoint1, XYZ pPoint2)
        {
            double angleInDeg = pPoint1.AngleInRadiansTo(pPoint2) * (180.0 / Math.PI);
            return angleInDeg;
        }

        public static XYZ MidPointTo(this XYZ pPoint1, XYZ pPoint2)
        {
            XYZ midPoint = new XYZ(
                (pPoint1.X + pPoint2.X) / 2.0,
                (pPoint1.Y + pPoint2.Y) / 2.0,
                (pPoint1.Z + pPoint2.Z) / 2.0);
            return midPoint;
        }

        /// <summary>
        /// Horizontal distance only: (0,0,0) to (3,4,9) gives 5.
        /// </summary>
        public static double DistanceXYto(this XYZ pPoint1, XYZ pPoint2)
        {
            double distanceXY = Math.Sqrt(
                ((pPoint2.Y - pPoint1.Y) * (pPoint2.Y - pPoint1.Y)) +
                ((pPoint2.X - pPoint1.X) * (pPoint2.X - pPoint1.X)));
            return distanceXY;
        }

        public static double DistanceZto(this XYZ pPoint1, XYZ pPoint2)
        {
            double distanceZ = Math.Abs(pPoint1.Z - pPoint2.Z);
            return distanceZ;
        }

        /// <summary>
        /// Moves the point by distance along angleInRad in the XY plane and keeps its Z, so
        /// (0,0,z), 0 rad and distance 2 gives (2,0,z).
        /// </summary>
        public static XYZ PolarPointXY(this XYZ pPoint, double angleInRad, double distance)
        {
            double xPolar =  pPoint.X + distance * Math.Cos(angleInRad);
            double yPolar = pPoint.Y + distance * Math.Sin(angleInRad);
            return new XYZ(xPolar, yPolar, pPoint.Z);
        }

        public static double GetWallLength(this ACWallInfo pWallInfo)
        {
            return GetWallLength(pWallInfo.Wall, pWallInfo.IsShaftRoomWall);
        }

        /// <summary>
        /// Trims or extends the raw location-curve length by the half-widths of walls joined at
        /// either end. The wall's Location must be a LocationCurve, or the final line throws.
        /// </summary>
        public static double GetWallLength(this Wall pWall, bool isShaftRoomWall)
        {
            LocationCurve wallLocationCurve = (pWall.Location as LocationCurve);
            double offsetOfOverlappingWalls = 0.0;
            try
            {
                // Index 0 is the start end and index 1 is the end end of the curve.
                for (int i = 0; i < 2; i++)
                {
                    // wallLocationCurve.ElementsAtJoin indicates which end of the selected wall is joined.
                    ElementArray aJoinedElements = wallLocationCurve.get_ElementsAtJoin(i);

                    // Get a list of walls connected to a curve end: 
                    List<Wall> aConnectedWalls = ACWallLines.GetWallsOnlyList(aJoinedElements);

                    foreach (Wall aWall in aConnectedWalls)
                    {
                        // Skips the wall itself if it shows up among the elements at its own join.
                        if (aWall.UniqueId != pWall.UniqueId)
                        {
                            // Example: a 10 ft wall joined to a 0.5 ft wall with a different name
                            // gives 10 - 0.25 = 9.75. If the wall has the same name, or this is a
                            // shaft room wall, the net change is +0.25, which gives 10.25.
                            offsetOfOverlappingWalls += aWall.WallType.Width / 2.0;
                            if (isShaftRoomWall || aWall.Name == pWall.Name)
                                offsetOfOverlappingWalls -= aWall.WallType.Width;
                        }
                    }
                }
            }
            catch { }

            return wallLocationCurve.Curve.Length - offsetOfOverlappingWalls;
        }


        /// <summary>
        /// XYZ values are replaced rather than changed, so these three helpers return a copy with
        /// one coordinate swapped.
        /// </summary>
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
    }
}
