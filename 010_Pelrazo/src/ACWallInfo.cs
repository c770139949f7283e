/*
 * Wraps a Revit wall and, at construction, caches its level elevation, type width, length and a
 * classification taken from the type's function parameter. The room checks use Revit's spatial
 * geometry for each room to learn whether the wall bounds it. GetExactWallEdgeLines builds the
 * wall's two long faces as lines offset half the width to each side of its location line, and
 * GetExactWallWidthLinesAtEnds joins their ends into the two short end lines.
 */
namespace Pelrazo
{
    using System;
    using System.Collections.Generic;
    using Autodesk.Revit.DB;
    using Pelrazo.Classes;

    public class ACWallInfo
    {
        #region Class Variables

        private Wall mWall;
        private List<ACRoomInfo> mRoomInfosList;
        private List<ACOpening> mOpeningsList;
        private WallType mWallType;
        private double mWallElevation;
        private double mWallWidth;
        private double mWallLength;
        private bool mIsWallAdjacentRoomsDepartmentIsSame;
        private bool mIsShaftRoomWall;

        #endregion //Class Variables

        public ACWallInfo(Wall pWall)
        {
            Wall = pWall;
            InitializeAndUpdateInfo();
        }

        #region Properties

        public Wall Wall
        {
            get { return mWall; }
            set { mWall = value; }
        }

        public List<ACRoomInfo> RoomInfosList
        {
            get { return mRoomInfosList; }
            set { mRoomInfosList = value; }
        }

        public List<ACOpening> OpeningsList
        {
            get { return mOpeningsList; }
            set { mOpeningsList = value; }
        }

        public WallType WallType
        {
            get { return mWallType; }
            set { mWallType = value; }
        }

        public double WallElevation
        {
            get { return mWallElevation; }
            set { mWallElevation = value; }
        }

        public double WallWidth
        {
            get { return mWallWidth; }
            set { mWallWidth = value; }
        }

        public double WallLength
        {
            get { return mWallLength; }
            set { mWallLength = value; }
        }

        public bool IsWallAdjacentRoomsDepartmentIsSame
        {
            get { return mIsWallAdjacentRoomsDepartmentIsSame; }
            set { mIsWallAdjacentRoomsDepartmentIsSame = value; }
        }

        public bool IsShaftRoomWall
        {
            get { return mIsShaftRoomWall; }
            set { mIsShaftRoomWall = value; }
        }

        #endregion //Properties

        private void InitializeAndUpdateInfo()
        {
            // Both lists and both flags start empty or false; the constructor never fills them.
            IsWallAdjacentRoomsDepartmentIsSame = false;
            RoomInfosList = new List<ACRoomInfo>();
            OpeningsList = new List<ACOpening>();

            Level wallLevel = ACVersionHandler.GetLevel(Wall);
            WallType = GetWallType();
            WallElevation = wallLevel.Elevation;
            WallWidth = Wall.WallType.Width;
            WallLength = this.GetWallLength();
            IsShaftRoomWall = false;
        }

        public WallType GetWallType()
        {
            var wallType = WallType.None;

            var typeParameter = Wall.WallType.get_Parameter(BuiltInParameter.FUNCTION_PARAM);
            // Only function values 0, 1 and 5 are mapped, to Interior, Exterior and Shaft; any
            // other value yields WallType.None.
            if (typeParameter.AsInteger() == 0)
            {
                wallType = WallType.Interior;
            }
            else if (typeParameter.AsInteger() == 1)
            {
                wallType = WallType.Exterior;
            }
            else if (typeParameter.AsInteger() == 5)
            {
                wallType = WallType.Shaft;
            }
            return wallType;
        }

        /// <summary>
        /// Rooms with no location or not bounded by the wall are skipped. The first non-empty
        /// department among the bounding rooms becomes the reference, and any later bounding room
        /// with a different value gives false. With no bounding rooms, or all sharing one
        /// department, the result is true.
        /// </summary>
        private bool IsWallTouchedRoomsDepartmentIsSame(Wall pWall, List<Autodesk.Revit.DB.Architecture.Room> pRoomsList)
        {
            string department = string.Empty;
            foreach ( Autodesk.Revit.DB.Architecture.Room room in pRoomsList )
            {
                if ( room.Location != null && IsRoomBoundaryWall( room, pWall ) )
                {
                    var parameter = room.get_Parameter(BuiltInParameter.ROOM_DEPARTMENT);
                    // While the reference is still empty, the next bounding room's value replaces
                    // it, so leading rooms without a department never count as a mismatch.
                    if (department == null || department == string.Empty)
                    {
                        department = parameter.AsString();
                    }
                    else if ( department != parameter.AsString() )
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Builds the room's full spatial geometry and scans each face's boundary subfaces for one
        /// hosted by this wall. The geometry is recomputed on every call.
        /// </summary>
        private bool IsRoomBoundaryWall(Autodesk.Revit.DB.Architecture.Room pRoom, Wall pWall)
        {
            // Any exception here is swallowed and treated as the wall not bounding the room.
            try
            {
                // detect the specific wall in all the boundary calculation options
                SpatialElementGeometryCalculator calculator = new SpatialElementGeometryCalculator(pWall.Document);
                SpatialElementGeometryResults results = calculator.CalculateSpatialElementGeometry(pRoom);
                Solid roomSolid = results.GetGeometry();
                foreach ( Face face in roomSolid.Faces )
                {
                    IList<SpatialElementBoundarySubface> subfaceList = results.GetBoundaryFaceInfo( face );
                    foreach ( SpatialElementBoundarySubface subface in subfaceList )
                    {
                        LinkElementId linkElementId = subface.SpatialBoundaryElement;
                        ElementId hostElementId = linkElementId.HostElementId;
                        if ( hostElementId != ElementId.InvalidElementId && pWall.Id == hostElementId )
                        {
                            return true;
                        }
                    }
                }
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// This method must be call on a newly created wall.
        /// </summary>
        public List<Curve> GetExactWallEdgeLines(double z)
        {
            List<Curve> pWallEdgeLinesList = new List<Curve>();
            LocationCurve wallLocationCurve = Wall.Location as LocationCurve;

            // Only the two end points are used, so the result is a straight segment even for a
            // curved location line.
            XYZ start = ACVersionHandler.GetEndPoint(wallLocationCurve.Curve, 0);
            XYZ end = ACVersionHandler.GetEndPoint(wallLocationCurve.Curve, 1);
            // Both points move to the requested height, so the edges lie in one horizontal plane.
            start = new XYZ(start.X, start.Y, z);   // z is wall elevation level
            end = new XYZ(end.X, end.Y, z);
            XYZ lineVector = start - end;
            // Z crossed with the wall direction is a horizontal perpendicular, scaled to length
            // 0.001; factor rescales it to half the width, e.g. width 0.8 gives factor 400 and an
            // offset of 0.4.
            XYZ lineNormal = XYZ.BasisZ.CrossProduct( lineVector ).Normalize()*0.001;
            double factor = WallWidth / 2.0 / lineNormal.GetLength();

            XYZ pointA = start.Add( lineNormal * factor );
            XYZ pointB = end.Add( lineNormal * factor );
            Curve edgeLine = ACHelper.CreateNewLine(pointA, pointB);
            pWallEdgeLinesList.Add( edgeLine );

            // The flipped normal puts the second edge the same distance on the opposite side, so
            // index 0 and 1 are the two faces.
            lineNormal = -lineNormal;
            XYZ pointC = start.Add( lineNormal * factor );
            XYZ pointD = end.Add( lineNormal * factor );
            Curve otherEdgeLine = ACHelper.CreateNewLine(pointC, pointD);
            pWallEdgeLinesList.Add(otherEdgeLine);

            return pWallEdgeLinesList;
        }

        /// <summary>
        /// Returns the list of start and end point lines of the exact wall boundaries.
        /// This method must be call on a newly created wall.
        /// </summary>
        public List<Curve> GetExactWallWidthLinesAtEnds(double z)
        {
            List<Curve> pWallWidthLinesList = new List<Curve>();
            List<Curve> wallEdgeLines = GetExactWallEdgeLines( z );

            // Index 0 joins both edges' start points and index 1 their end points; each line is
            // WallWidth long.
            Curve line1 = ACHelper.CreateNewLine(ACVersionHandler.GetEndPoint(wallEdgeLines[0], 0), ACVersionHandler.GetEndPoint(wallEdgeLines[1], 0));
            pWallWidthLinesList.Add(line1);
            Curve line2 = ACHelper.CreateNewLine(ACVersionHandler.GetEndPoint(wallEdgeLines[0], 1), ACVersionHandler.GetEndPoint(wallEdgeLines[1], 1));
            pWallWidthLinesList.Add(line2);

            return pWallWidthLinesList;
        }
    }
}
