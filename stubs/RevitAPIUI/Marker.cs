// STAND-IN FOR THE HOST (Autodesk Revit): the UI types of the stand-in live in RevitAPI.dll.
namespace Autodesk.Revit.UI
{
    internal static class RevitAPIUIMarker
    {
    }
}
