/*
 * Builds Revit boundary curves from walls, openings and points, with every result flattened to a
 * given elevation z, and classifies shaft walls by what they join. Cyclic location curves become
 * arcs through both ends and a middle tessellation point, and other curves become straight lines,
 * optionally offset from the wall centre to one side. For interior walls under the NTA command,
 * both wall faces are split around wide openings and the gaps are closed with cross lines. The
 * connection checks follow wall joins through ACHelper.AllWallsDictionary, skipping any wall not
 * in it. ACWallTypeAndCurve and the enums carry the classifications these helpers use.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Pelrazo.Classes;

namespace Pelrazo
{
    /// <summary>
    /// Holder that pairs a wall with its classification, a curve and a same-department flag; the
    /// constructor leaves the wall and curve null, the type None and the flag true, so callers fill
    /// in the rest.
    /// </summary>
    public class ACWallTypeAndCurve
    {
        public ACWallTypeAndCurve()
        {
            Wall = null;
            WallType = Pelrazo.WallType.None;
            Curve = null;
            IsWallAdjacentRoomsDepartmentIsSame = true;
        }

        Wall m_Wall;
        public Wall Wall
        {
            get
            {
                return m_Wall;
            }
            set
            {
                m_Wall = value;
            }
        }

        WallType m_WallType;
        public WallType WallType
        {
            get
            {
                return m_WallType;
            }
            set
            {
                m_WallType = value;
            }
        }

        Curve m_Curve;
        public Curve Curve
        {
            get
            {
                return m_Curve;
            }
            set
            {
                m_Curve = value;
            }
        }

        bool m_IsWallAdjacentRoomsDepartmentIsSame;
        public bool IsWallAdjacentRoomsDepartmentIsSame
        {
            get
            {
                return m_IsWallAdjacentRoomsDepartmentIsSame;
            }
            set
            {
                m_IsWallAdjacentRoomsDepartmentIsSame = value;
            }
        }
    }

    public static class ACWallLines
    {
        /// <summary>
        /// Returns a curve at elevation z that follows the element's location curve, as an arc for
        /// cyclic curves and as a straight line otherwise; a location that is not a LocationCurve
        /// fails on the first property access.
        /// </summary>
        public static Curve GetSeparatorLine(CurveElement pCurveElement, double z)
        {
            LocationCurve pLocationCurve = pCurveElement.Location as LocationCurve;
            bool isCircularWall = pLocationCurve.Curve.IsCyclic;

            if (isCircularWall)
            {
                // The middle tessellation point, index count / 2 (e.g. 9 points gives index 4), is
                // a third point on the curve, so the rebuilt arc bends the same way as the
                // original.
                int tempCount = pLocationCurve.Curve.Tessellate().Count;
                XYZ pMidPoint = pLocationCurve.Curve.Tessellate()[tempCount / 2];
                XYZ pPoint1 = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 0);
                XYZ pPoint2 = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 1);
                pMidPoint = new XYZ(pMidPoint.X, pMidPoint.Y, z);
                pPoint1 = new XYZ(pPoint1.X, pPoint1.Y, z);
                pPoint2 = new XYZ(pPoint2.X, pPoint2.Y, z);
                Arc pArc = ACVersionHandler.GetArc(pPoint1, pPoint2, pMidPoint);
                return pArc;
            }
            else
            {
                XYZ pStartPoint = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 0);
                XYZ pEndPoint = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 1);

                // Both ends move by the same 0.001 in X and in Y, so the line keeps the location
                // line's direction and length but does not lie exactly on it.
                pStartPoint = new XYZ(pStartPoint.X + 0.001, pStartPoint.Y + 0.001, z);
                pEndPoint = new XYZ(pEndPoint.X + 0.001, pEndPoint.Y + 0.001, z);

                Line pLine = ACHelper.CreateNewLine(pStartPoint, pEndPoint);
                return pLine;
            }
        }

        /// <summary>
        /// Copies both points to elevation z and joins them with a straight line.
        /// </summary>
        public static Curve GetLineFromPoints(XYZ pStartPoint, XYZ pEndPoint, double z)
        {
            pStartPoint = new XYZ(pStartPoint.X, pStartPoint.Y, z);
            pEndPoint = new XYZ(pEndPoint.X, pEndPoint.Y, z);

            return ACHelper.CreateNewLine(pStartPoint, pEndPoint);
        }

        /// <summary>
        /// Approximates a circle at elevation z by two half arcs that share the left and right
        /// points on the X axis through the centre, one passing the top point and one the bottom
        /// point.
        /// </summary>
        public static List<ACCurve> GetCircleArcs(XYZ pCenterPoint, double radius, double z)
        {
            List<ACCurve> list = new List<ACCurve>();
            pCenterPoint = pCenterPoint.UpdateZGetPoint(z);

            XYZ pLeftPoint = pCenterPoint.UpdateXGetPoint(pCenterPoint.X - radius);
            XYZ pRightPoint = pCenterPoint.UpdateXGetPoint(pCenterPoint.X + radius);
            XYZ pTopPoint = pCenterPoint.UpdateYGetPoint(pCenterPoint.Y + radius);
            XYZ pBottomPoint = pCenterPoint.UpdateYGetPoint(pCenterPoint.Y - radius);

            // The two calls differ only in the third point, so the first curve covers the half
            // with larger Y and the second the half with smaller Y.
            var leftUpCurve = new ACCurve(false);
            leftUpCurve.UpdateCurveUsingPointsOfArc(pLeftPoint, pRightPoint, pTopPoint);
            list.Add(leftUpCurve);

            var leftDownCurve = new ACCurve(false);
            leftDownCurve.UpdateCurveUsingPointsOfArc(pLeftPoint, pRightPoint, pBottomPoint);
            list.Add(leftDownCurve);

            return list;
        }

        #region Area Lines

        /// <summary>
        /// Returns the wall's location curve at elevation z, or a copy offset by
        /// distanceFromWallCenter to the interior or exterior side; arcs are offset radially and
        /// lines sideways.
        /// </summary>
        public static Curve GetCurve(Wall pWall, double distanceFromWallCenter, double z, bool isCurveInteriorSide)
        {
            LocationCurve pLocationCurve = pWall.Location as LocationCurve;

            XYZ pStartPoint = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 0);
            XYZ pEndPoint = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 1);

            pStartPoint = new XYZ(pStartPoint.X, pStartPoint.Y, z);
            pEndPoint = new XYZ(pEndPoint.X, pEndPoint.Y, z);

            bool isCircularWall = pLocationCurve.Curve.IsCyclic;

            if (isCircularWall)
            {
                int tempCount = pLocationCurve.Curve.Tessellate().Count;

                XYZ pMidPoint = pLocationCurve.Curve.Tessellate()[tempCount / 2];
                pMidPoint = new XYZ(pMidPoint.X, pMidPoint.Y, z);

                Arc pArc = null;
                // With zero distance the curve is only moved to z, the exterior end extension
                // below is not applied, and isCurveInteriorSide has no effect.
                if (distanceFromWallCenter == 0)
                {
                    pArc = ACVersionHandler.GetArc(pStartPoint, pEndPoint, pMidPoint);
                }
                else
                {
                    Arc tempArc = ACVersionHandler.GetArc(pStartPoint, pEndPoint, pMidPoint);

                    XYZ pArcCenter = tempArc.Center;

                    double radius = tempArc.Radius;

                    // Each point is scaled about the arc centre; e.g. radius 10 and distance 1
                    // give factor 0.9 for the interior side (points pulled toward the centre) and
                    // 1.1 for the exterior side.
                    double incrementDecrement = (isCurveInteriorSide ? (radius - distanceFromWallCenter) : (radius + distanceFromWallCenter));

                    double factor = incrementDecrement / radius;

                    XYZ vec1 = pStartPoint - pArcCenter;
                    XYZ pStart1 = pArcCenter + (vec1 * factor);
                    pStart1 = new XYZ(pStart1.X, pStart1.Y, z);

                    XYZ vec2 = pEndPoint - pArcCenter;
                    XYZ pEnd1 = pArcCenter + (vec2 * factor);
                    pEnd1 = new XYZ(pEnd1.X, pEnd1.Y, z);

                    XYZ vec3 = pMidPoint - pArcCenter;
                    XYZ pMid1 = pArcCenter + (vec3 * factor);
                    pMid1 = new XYZ(pMid1.X, pMid1.Y, z);

                    pArc = ACVersionHandler.GetArc(pStart1, pEnd1, pMid1);
                }

                return pArc;
            }
            else
            {
                Line pLine = null;
                if (distanceFromWallCenter == 0)
                {
                    pLine = ACHelper.CreateNewLine(pStartPoint, pEndPoint);
                }
                else
                {
                    // The cross product of BasisZ with start minus end is horizontal and
                    // perpendicular to the wall; e.g. a wall from (0,0) to (10,0) gives start
                    // minus end (-10,0,0), and the cross product gives (0,-10,0), pointing toward
                    // negative Y.
                    XYZ vectorBetweenStartAndEndPoints = pStartPoint - pEndPoint;

                    XYZ unitVectorWithLengthOf0Point001 = XYZ.BasisZ.CrossProduct(vectorBetweenStartAndEndPoints).Normalize() * 0.001;

                    // A flipped wall reverses which side counts as interior, and an exterior
                    // request reverses it again, so a flipped exterior request uses the unflipped
                    // direction.
                    if (pWall.Flipped)
                        unitVectorWithLengthOf0Point001 = -unitVectorWithLengthOf0Point001;

                    if (!isCurveInteriorSide)
                    {
                        unitVectorWithLengthOf0Point001 = -unitVectorWithLengthOf0Point001;
                    }

                    // Dividing the distance by the vector's 0.001 length and multiplying back
                    // makes the total shift exactly distanceFromWallCenter along the
                    // perpendicular.
                    double factor = distanceFromWallCenter / unitVectorWithLengthOf0Point001.GetLength();

                    pStartPoint = pStartPoint.Add(unitVectorWithLengthOf0Point001 * factor);
                    pEndPoint = pEndPoint.Add(unitVectorWithLengthOf0Point001 * factor);

                    // On the exterior side, a long enough wall's line is extended past each end by
                    // half the wall type width; e.g. a 10 ft wall 1 ft wide gives an 11 ft line,
                    // because start minus end points away from the end.
                    if (!isCurveInteriorSide)
                    {
                        // The horizontal length is converted to millimetres before the comparison,
                        // so ACHelper.WallMinLengthReqdForExtraLengthLine is a millimetre value.
                        if (vectorBetweenStartAndEndPoints.GetLength().FeetToMillimeter() > ACHelper.WallMinLengthReqdForExtraLengthLine)
                        {
                            XYZ extraLength = vectorBetweenStartAndEndPoints * (pWall.WallType.Width / 2 / vectorBetweenStartAndEndPoints.GetLength());

                            pStartPoint = pStartPoint + extraLength;
                            pEndPoint = pEndPoint + (-extraLength);
                        }
                    }

                    // The start and end are set back to elevation z before the line is built.
                    pStartPoint = new XYZ(pStartPoint.X, pStartPoint.Y, z);
                    pEndPoint = new XYZ(pEndPoint.X, pEndPoint.Y, z);

                    pLine = ACHelper.CreateNewLine(pStartPoint, pEndPoint);
                }
                return pLine;
            }
        }

        /// <summary>
        /// For an interior wall with openings, and only while ACHelper.CurrentCommand is NTA,
        /// appends lines on both faces of the wall at half its width from the centre, split at
        /// every opening at least ACHelper.OpeningWidthToConsiderForArea wide; otherwise the list
        /// is left as it is.
        /// </summary>
        public static void AddCurvesForInteriorWallIfOpeningsExistForNTACommand(List<Curve> pCurvesList, ACWallInfo pWallInfo, double z)
        {
            if (pWallInfo.WallType == WallType.Interior && ACHelper.CurrentCommand == Command.NTA && pWallInfo.OpeningsList.Count > 0)
            {
                LocationCurve pLocationCurve = pWallInfo.Wall.Location as LocationCurve;

                XYZ pStartPointOfWall = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 0);
                XYZ pEndPointOfWall = ACVersionHandler.GetEndPoint(pLocationCurve.Curve, 1);

                pStartPointOfWall = new XYZ(pStartPointOfWall.X, pStartPointOfWall.Y, z);
                pEndPointOfWall = new XYZ(pEndPointOfWall.X, pEndPointOfWall.Y, z);

                XYZ vectorBetweenStartAndEndPoints = pStartPointOfWall - pEndPointOfWall;

                XYZ unitVectorWithLengthOf0Point001 = XYZ.BasisZ.CrossProduct(vectorBetweenStartAndEndPoints).Normalize() * 0.001;

                // The factor scales the 0.001 perpendicular to half the wall width, so each face
                // line sits WallWidth / 2 from the centre line; unlike GetCurve, the wall's
                // Flipped state is not used.
                double factor = pWallInfo.WallWidth / 2 / unitVectorWithLengthOf0Point001.GetLength();

                XYZ pStart1;
                XYZ pEnd1;
                XYZ pStart2 = XYZ.Zero;
                XYZ pEnd2 = XYZ.Zero;

                Line pLine1;
                Line pLine2 = null;

                // Openings are handled in order of the horizontal distance from the wall start to
                // each opening's left midpoint, so each opening's face segments start where the
                // previous opening ended.
                List<ACOpening> pOpeningList = pWallInfo.OpeningsList.OrderBy(o => (o.LeftMidPoint.DistanceXYto(pStartPointOfWall))).ToList();
                foreach (var pOpening in pOpeningList)
                {
                    // Narrower openings are skipped here and stay inside the continuous face
                    // segments.
                    if (pOpening.Width >= ACHelper.OpeningWidthToConsiderForArea)
                    {
                        XYZ pLeftMidPoint = pOpening.LeftMidPoint;
                        pLeftMidPoint = new XYZ(pLeftMidPoint.X, pLeftMidPoint.Y, z);

                        XYZ pRightMidPoint = pOpening.RightMidPoint;
                        pRightMidPoint = new XYZ(pRightMidPoint.X, pRightMidPoint.Y, z);

                        // This face runs from the current segment start to the opening's left
                        // midpoint, shifted to the first side; pEnd12 keeps the same side's point
                        // at the right midpoint.
                        pStart1 = pStartPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);
                        pEnd1 = pLeftMidPoint.Add(unitVectorWithLengthOf0Point001 * factor);

                        pLine1 = ACHelper.CreateNewLine(pStart1, pEnd1);
                        if (pLine1 != null)
                            pCurvesList.Add(pLine1);

                        XYZ pEnd12 = pRightMidPoint.Add(unitVectorWithLengthOf0Point001 * factor);

                        // The perpendicular is reversed to build the matching segment on the other
                        // face.
                        unitVectorWithLengthOf0Point001 = -unitVectorWithLengthOf0Point001;

                        pStart2 = pStartPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);
                        pEnd2 = pLeftMidPoint.Add(unitVectorWithLengthOf0Point001 * factor);

                        pLine2 = ACHelper.CreateNewLine(pStart2, pEnd2);
                        if (pLine2 != null)
                            pCurvesList.Add(pLine2);

                        XYZ pEnd22 = pRightMidPoint.Add(unitVectorWithLengthOf0Point001 * factor);

                        // Three short lines close the gap: one across the wall at the opening's
                        // left edge, one from the left midpoint to the right midpoint, and one
                        // across the wall at the right edge.
                        pLine1 = ACHelper.CreateNewLine(pEnd1, pEnd2);
                        if (pLine1 != null)
                            pCurvesList.Add(pLine1);

                        Line pLine3 = ACHelper.CreateNewLine(pLeftMidPoint, pRightMidPoint);
                        if (pLine3 != null)
                            pCurvesList.Add(pLine3);

                        Line pLine4 = ACHelper.CreateNewLine(pEnd12, pEnd22);
                        if (pLine4 != null)
                            pCurvesList.Add(pLine4);

                        // The next pair of face segments starts at this opening's right midpoint.
                        pStartPointOfWall = pRightMidPoint.Clone();

                        // The vector is reversed back, so every iteration and the final segments
                        // start on the same side as the first one.
                        unitVectorWithLengthOf0Point001 = -unitVectorWithLengthOf0Point001;
                    }
                }

                // The last pair of face segments runs from the last opening's right midpoint, or
                // the wall start if no opening qualified, to the wall end.
                pStart1 = pStartPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);
                pEnd1 = pEndPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);

                pLine1 = ACHelper.CreateNewLine(pStart1, pEnd1);
                if (pLine1 != null)
                    pCurvesList.Add(pLine1);

                unitVectorWithLengthOf0Point001 = -unitVectorWithLengthOf0Point001;

                pStart2 = pStartPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);
                pEnd2 = pEndPointOfWall.Add(unitVectorWithLengthOf0Point001 * factor);

                pLine2 = ACHelper.CreateNewLine(pStart2, pEnd2);
                // Only non-null lines are added throughout this method.
                if (pLine2 != null)
                    pCurvesList.Add(pLine2);
            }
        }

        #endregion

        #region Wall Related

        /// <summary>
        /// True when a shaft wall is joined, at either end, to a wall classified as Interior,
        /// searching through at most one intermediate shaft wall; a wall that is not a shaft
        /// returns false at once.
        /// </summary>
        private static bool IsConnectedToInterior(ACWallInfo pWallInfo, int nRepetitions)
        {
            bool isConnectedToInterior = false;

            // Starting from 0, depth 0 checks the direct neighbours and depth 1 checks their
            // neighbours; the call at depth 2 returns false without looking.
            if (nRepetitions == 2)
                return false;

            if (pWallInfo.WallType == WallType.Shaft)
            {
                LocationCurve pLocationCurve = pWallInfo.Wall.Location as LocationCurve;

                for (int i = 0; i < 2; i++)
                {
                    ElementArray pElementArray = pLocationCurve.get_ElementsAtJoin(i);
                    List<Wall> pAdjacentWallsList = ACWallLines.GetWallsOnlyList(pElementArray);
                    foreach (var pAdjacentWall in pAdjacentWallsList)
                    {
                        // Joined walls that are not in the shared dictionary are ignored, both
                        // here and in the recursion.
                        if (!ACHelper.AllWallsDictionary.Keys.Contains(pAdjacentWall.Id))
                            continue;

                        var pAdjacentWallInfo = ACHelper.AllWallsDictionary[pAdjacentWall.Id];

                        if (pAdjacentWallInfo.WallType == WallType.Interior)
                        {
                            return true;
                        }

                        // The flag is never set to true, so a true result only comes from the
                        // returns inside the loop, and every non-interior neighbour is searched in
                        // turn.
                        if (!isConnectedToInterior)
                        {
                            if (IsConnectedToInterior(pAdjacentWallInfo, nRepetitions + 1))
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return isConnectedToInterior;
        }

        /// <summary>
        /// Same bounded search as IsConnectedToInterior, but true when a reached wall is Exterior
        /// or is an Interior wall whose adjacent rooms belong to different departments.
        /// </summary>
        public static bool IsConnectedToExterior(ACWallInfo pWallInfo, int nRepetitions, List<Room> pRoomsList)
        {
            bool isConnectedToExterior = false;

            if (nRepetitions == 2)
                return false;

            if (pWallInfo.WallType == WallType.Shaft)
            {
                LocationCurve pLocationCurve = pWallInfo.Wall.Location as LocationCurve;

                for (int i = 0; i < 2; i++)
                {
                    ElementArray pElementArray = pLocationCurve.get_ElementsAtJoin(i);
                    List<Wall> pAdjacentWallsList = ACWallLines.GetWallsOnlyList(pElementArray);
                    foreach (var pAdjacentWall in pAdjacentWallsList)
                    {
                        if (!ACHelper.AllWallsDictionary.Keys.Contains(pAdjacentWall.Id))
                            continue;

                        var pAdjacentWallInfo = ACHelper.AllWallsDictionary[pAdjacentWall.Id];

                        if (pAdjacentWallInfo.WallType == WallType.Exterior)
                        {
                            return true;
                        }

                        // An interior neighbour with rooms of different departments on its two
                        // sides counts as exterior for this check.
                        if (pAdjacentWallInfo.WallType == WallType.Interior)
                        {
                            if (!pAdjacentWallInfo.IsWallAdjacentRoomsDepartmentIsSame)
                                return true;
                        }

                        if (!isConnectedToExterior)
                        {
                            if (IsConnectedToExterior(pAdjacentWallInfo, nRepetitions + 1, pRoomsList))
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return isConnectedToExterior;
        }

        /// <summary>
        /// True as soon as any wall joined at either end of the model curve has a type whose
        /// function parameter reads as integer 0 or 1; it does not use the wall dictionary.
        /// </summary>
        private static bool IsConnectedToExterior(ModelCurve pModelCurve)
        {
            LocationCurve pLocationCurve = pModelCurve.Location as LocationCurve;

            for (int i = 0; i < 2; i++)
            {
                ElementArray pElementArray = pLocationCurve.get_ElementsAtJoin(i);
                List<Wall> pAdjacentWallsList = ACWallLines.GetWallsOnlyList(pElementArray);
                foreach (var pAdjacentWall in pAdjacentWallsList)
                {
                    Parameter parameter = pAdjacentWall.WallType.get_Parameter(BuiltInParameter.FUNCTION_PARAM);

                    int paramAsInteger = parameter.AsInteger();

                    if (paramAsInteger == 0 || paramAsInteger == 1)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// True if any wall joined at either end of this wall, other than itself, is a shaft-room
        /// wall in the dictionary that is shorter than 300 mm.
        /// </summary>
        public static bool IsAnyAdjacentShaftWallLengthLessThan300mm(ACWallInfo pWallInfo)
        {
            LocationCurve pLocationCurve = pWallInfo.Wall.Location as LocationCurve;

            for (int i = 0; i < 2; i++)
            {
                ElementArray pElementArray = pLocationCurve.get_ElementsAtJoin(i);
                List<Wall> pAdjacentWallsList = ACWallLines.GetWallsOnlyList(pElementArray);
                foreach (var pAdjacentWall in pAdjacentWallsList)
                {
                    // The wall itself is skipped by UniqueId before the dictionary lookup.
                    if (pAdjacentWall.UniqueId == pWallInfo.Wall.UniqueId)
                        continue;
                    if (ACHelper.AllWallsDictionary.Keys.Contains(pAdjacentWall.Id))
                    {
                        var pAdjacentWallInfo = ACHelper.AllWallsDictionary[pAdjacentWall.Id];
                        if (pAdjacentWallInfo.IsShaftRoomWall)
                        {
                            // 0.9842519685039369 ft is 300 mm divided by 304.8 mm per foot, so
                            // WallLength is compared in feet.
                            if (pAdjacentWallInfo.WallLength < 0.9842519685039369)
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns only the Wall elements of the array in their original order, or an empty list
        /// for a null array, so callers can iterate without a null check.
        /// </summary>
        public static List<Wall> GetWallsOnlyList(ElementArray pElementArray)
        {
            List<Wall> pList = new List<Wall>();
            if (pElementArray != null)
            {
                foreach (var pElement in pElementArray)
                {
                    if (pElement is Wall)
                    {
                        var pWall = pElement as Wall;
                        pList.Add(pWall);
                    }
                }
            }
            return pList;
        }

        #endregion
        /// <summary>
        /// Adds the new curve unless some curve already in the list has almost the same start and
        /// end points in the same order; a null curve is ignored.
        /// </summary>
        public static void IsCurveDoesNotExistAddToList(List<Curve> pCurvesList, Curve pNewCurve)
        {
            if (pNewCurve == null)
                return;

            foreach (var pCurve in pCurvesList)
            {
                XYZ p1 = ACVersionHandler.GetEndPoint(pCurve, 0);
                XYZ p2 = ACVersionHandler.GetEndPoint(pCurve, 1);

                XYZ p3 = ACVersionHandler.GetEndPoint(pNewCurve, 0);
                XYZ p4 = ACVersionHandler.GetEndPoint(pNewCurve, 1);

                // Only endpoints are compared, so two arcs with the same ends but different bulges
                // count as equal, while a curve with its ends reversed counts as new.
                if (p1.IsAlmostEqualTo(p3) && p2.IsAlmostEqualTo(p4))
                    return;
            }
            pCurvesList.Add(pNewCurve);
        }
    }

    public enum AreaType
    {
        None,
        BRA,
        BTA,
        NTA,
    };

    /// <summary>
    /// AddCurvesForInteriorWallIfOpeningsExistForNTACommand compares ACHelper.CurrentCommand with
    /// NTA, so opening splits happen only under that command.
    /// </summary>
    public enum Command
    {
        None,
        BRA,
        BTA,
        NTA,
        RemoveAreaBoundaryLines,
        RePopulateAreaInfo,
        UpdateAreaValuesToRooms,
    };

    /// <summary>
    /// None is the default that the ACWallTypeAndCurve constructor assigns; the connection checks
    /// only explore walls of type Shaft.
    /// </summary>
    public enum WallType
    {
        Exterior,
        Interior,
        Shaft,
        None,
    }
}
