/*
 * Describes a wall opening (a door or some other opening) by its element id, origin, angle, size
 * and four corner points. The edge midpoints are worked out from the corners each time they are
 * read.
 */
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Plumbing = Autodesk.Revit.DB.Plumbing;
using Structure = Autodesk.Revit.DB.Structure;
using Drawing = System.Drawing;
using Expressions = System.Linq.Expressions;

namespace Pelrazo.Classes
{
    public class ACOpening
    {
        #region Setters and Getters

        private ElementId _elementId;
        public ElementId ElementId { get { return _elementId; } set { _elementId = value; } }

        private XYZ _origin;
        public XYZ Origin { get { return _origin; } set { _origin = value; } }

        private double _angle;
        public double Angle { get { return _angle; } set { _angle = value; } }

        private double _height;
        public double Height { get { return _height; } set { _height = value; } }

        private double _width;
        public double Width { get { return _width; } set { _width = value; } }

        private XYZ _bottomLeftPoint;
        public XYZ BottomLeftPoint { get { return _bottomLeftPoint; } set { _bottomLeftPoint = value; } }

        private XYZ _bottomRightPoint;
        public XYZ BottomRightPoint { get { return _bottomRightPoint; } set { _bottomRightPoint = value; } }

        private XYZ _topLeftPoint;
        public XYZ TopLeftPoint { get { return _topLeftPoint; } set { _topLeftPoint = value; } }

        private XYZ _topRightPoint;
        public XYZ TopRightPoint { get { return _topRightPoint; } set { _topRightPoint = value; } }

        private bool _isDoor;
        public bool IsDoor { get { return _isDoor; } set { _isDoor = value; } }

        /// <summary>
        /// Each edge midpoint needs both of its corners set, because MidPointTo reads their
        /// coordinates.
        /// </summary>
        public XYZ TopMidPoint { get { return TopLeftPoint.MidPointTo(TopRightPoint); } }
        public XYZ RightMidPoint { get { return TopRightPoint.MidPointTo(BottomRightPoint); } }
        public XYZ BottomMidPoint { get { return BottomRightPoint.MidPointTo(BottomLeftPoint); } }
        public XYZ LeftMidPoint { get { return BottomLeftPoint.MidPointTo(TopLeftPoint); } }

        #endregion

        /// <summary>
        /// Leaves every field at its .NET default, with null points and a null ElementId; call
        /// Initialize to get zero values instead.
        /// </summary>
        public ACOpening()
        { }

        /// <summary>
        /// Copies field by field. The points and ElementId are reference types, so the new opening
        /// refers to the same objects as the source.
        /// </summary>
        public ACOpening(ACOpening pOpening)
        {
            ElementId = pOpening.ElementId;
            Origin = pOpening.Origin;
            Angle = pOpening.Angle;
            Height = pOpening.Height;
            Width = pOpening.Width;
            BottomLeftPoint = pOpening.BottomLeftPoint;
            BottomRightPoint = pOpening.BottomRightPoint;
            TopLeftPoint = pOpening.TopLeftPoint;
            TopRightPoint = pOpening.TopRightPoint;
            IsDoor = pOpening.IsDoor;
        }

        /// <summary>
        /// Resets the opening to an empty state: an invalid element id, points at the origin, zero
        /// size and angle, and not a door.
        /// </summary>
        public void Initialize()
        {
            ElementId = ElementId.InvalidElementId;
            Origin = XYZ.Zero;
            Angle = 0.0;
            Height = 0.0;
            Width = 0.0;
            BottomLeftPoint = XYZ.Zero;
            BottomRightPoint = XYZ.Zero;
            TopLeftPoint = XYZ.Zero;
            TopRightPoint = XYZ.Zero;
            IsDoor = false;
        }
    }
}
