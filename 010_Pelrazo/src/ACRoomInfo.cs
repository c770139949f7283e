/*
 * Wraps a Revit room with its department text and a flag for rooms whose name begins with the
 * literal prefix SCHAKT, both read once in the constructor.
 */
namespace Pelrazo
{
    using System;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Architecture;

    public class ACRoomInfo
    {
        #region Class Variables

        private Room mRoom;
        private string mDepartment;
        private bool mIsShaftRoom;

        #endregion //Class Variables

        public ACRoomInfo(Room pRoom)
        {
            Room = pRoom;
            var departmentParameter = pRoom.get_Parameter(BuiltInParameter.ROOM_DEPARTMENT);
            Department = departmentParameter.AsString();
            // StartsWith is case-sensitive here, and later renames of the room are not reflected
            // in the flag.
            IsShaftRoom = pRoom.Name.StartsWith("SCHAKT");
        }

        #region Properties

        public Room Room
        {
            get { return mRoom; }
            set { mRoom = value; }
        }

        public string Department
        {
            get { return mDepartment; }
            set { mDepartment = value; }
        }

        public bool IsShaftRoom
        {
            get { return mIsShaftRoom; }
            set { mIsShaftRoom = value; }
        }

        #endregion //Properties
    }
}
