/*
 * Saves the values of the project parameters named in the XML list, deletes those parameters, and
 * can later write the saved values back. SaveAndDeleteAllParameters first matches each editable,
 * non-shared parameter of the project information against the XML titles and sorts the matches
 * into three lists by category: project information, rooms and floor plans. It then reads the
 * current string values from the project information, from every room and from every plan element,
 * and deletes the matched parameters in one transaction. UpdateAllParametersValues looks each
 * saved name up again on its element and sets the saved string, so it has effect only where a
 * parameter with that name exists again. The lists are shared state between these calls, so the
 * save-and-delete call must come first.
 */
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace Pelrazo.Classes
{
  public class ACDeleteProjectParameters
  {
    private ACXmlParameters _XmlParameters;
    /// <summary>
    /// XML entries chosen for deletion, one list per category, filled only by
    /// GetProjectParametersToDelete and never cleared, so a second SaveAndDeleteAllParameters on
    /// the same instance appends to them.
    /// </summary>
    private List<ACXmlParameter> PropertyAndBuildingsProjectParametersToDelete { get; set; }
    private List<ACXmlParameter> RoomsProjectParametersToDelete { get; set; }
    private List<ACXmlParameter> FloorsProjectParametersToDelete { get; set; }
    /// <summary>
    /// Saved values, one entry per element and matched title that the element actually has; the
    /// update step replays them in list order.
    /// </summary>
    public List<ACParameter> RoomParametersListToUpdate { get; set; }
    public List<ACParameter> FloorParametersListToUpdate { get; set; }
    public List<ACParameter> PropertyAndBuildingProjectParametersListToUpdate { get; set; }

    public ACXmlParameters XmlParameters { get => _XmlParameters; set => _XmlParameters = value; }

    public ACDeleteProjectParameters(ACXmlParameters pXmlParameters)
    {
      PropertyAndBuildingsProjectParametersToDelete = new List<ACXmlParameter>();
      RoomsProjectParametersToDelete = new List<ACXmlParameter>();
      FloorsProjectParametersToDelete = new List<ACXmlParameter>();
      RoomParametersListToUpdate = new List<ACParameter>();
      FloorParametersListToUpdate = new List<ACParameter>();
      PropertyAndBuildingProjectParametersListToUpdate = new List<ACParameter>();

      XmlParameters = pXmlParameters;
    }

    // Public
    public void SaveAndDeleteAllParameters()
    {
      // The order is required: the save step reads the lists that the scan fills, and values must
      // be read before the delete transaction removes the parameters.
      GetProjectParametersToDelete();
      SaveAllParametersValues();
      DeleteAllProjectParameters();
    }

    public void UpdateAllParametersValues()
    {
      // Revit allows changes only inside a started transaction; if an exception escapes before
      // Commit, disposing the uncommitted transaction rolls back all three groups together.
      using (Transaction transaction = new Transaction(ACApplication.Document, "Update params"))
      {
        transaction.Start();
        UpdatePropertyAndBuildingProjectParametersValues();
        UpdateRoomProjectParametersValues();
        UpdateFloorProjectParametersValues();
        transaction.Commit();
      }
    }

    // Private
    private void SaveAllParametersValues()
    {
      SavePropertyAndBuildingProjectParametersValues();
      SaveRoomProjectParametersValues();
      SaveFloorProjectParametersValues();
    }

    private void DeleteAllProjectParameters()
    {
      using (Transaction transaction = new Transaction(ACApplication.Document, "Delete params"))
      {
        transaction.Start();
        DeleteParameters(PropertyAndBuildingsProjectParametersToDelete);
        DeleteParameters(RoomsProjectParametersToDelete);
        DeleteParameters(FloorsProjectParametersToDelete);
        transaction.Commit();
      }
    }

    /// <summary>
    /// Only the parameters of the project information element are scanned, even for the room and
    /// floor-plan categories. A parameter is picked when it is not null, editable and not shared.
    /// Its definition name must also equal an XML title.
    /// </summary>
    private void GetProjectParametersToDelete()
    {
      ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
      foreach (Autodesk.Revit.DB.Parameter parameter in projectInfo.Parameters)
      {
        if (parameter is null || parameter.IsReadOnly) continue;
        if (parameter.IsShared) continue;
        var parameterName = parameter.Definition.Name;
        // The title match is exact and case-sensitive. If the XML list holds the same title twice,
        // FirstOrDefault makes the first entry decide the category.
        var xmlParameter = XmlParameters.XmlParametersList.Where(p => p.Title == parameterName).FirstOrDefault();
        if (xmlParameter is null) continue;

        // Categories are compared upper-case against the ACHelper keys; an entry with any other
        // category is ignored.
        if (xmlParameter.Category.ToUpper() == ACHelper.kCategoryUpperProjectInformation)
        {
          PropertyAndBuildingsProjectParametersToDelete.Add(xmlParameter);
        }
        else if (xmlParameter.Category.ToUpper() == ACHelper.kCategoryUpperRooms)
        {
          RoomsProjectParametersToDelete.Add(xmlParameter);
        }
        else if (xmlParameter.Category.ToUpper() == ACHelper.kCategoryUpperFloorPlans)
        {
          FloorsProjectParametersToDelete.Add(xmlParameter);
        }
      }
    }

    private void SavePropertyAndBuildingProjectParametersValues()
    {
      if (PropertyAndBuildingsProjectParametersToDelete.Count == 0)
        return;
      ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
      foreach (var xmlParameter in PropertyAndBuildingsProjectParametersToDelete)
      {
        var parameterTitle = xmlParameter.Title;
        // The name is resolved again on the element, with the same read-only and shared checks as
        // the scan; AsString returns null for parameters that do not store text.
        var buildingParameter = ACVersionHandler.GetParameterUsingName(projectInfo, parameterTitle);
        if (buildingParameter is null) continue;
        if (buildingParameter.IsReadOnly) continue;
        if (buildingParameter.IsShared) continue;

        // The stored category is the upper-case constant, not the text from the XML entry.
        var acParameter = new ACParameter() { Element = projectInfo, Category = ACHelper.kCategoryUpperProjectInformation, Name = parameterTitle, Value = buildingParameter.AsString() };
        PropertyAndBuildingProjectParametersListToUpdate.Add(acParameter);
      }
    }

    private void SaveRoomProjectParametersValues()
    {
      if (RoomsProjectParametersToDelete.Count == 0)
        return;

      // Every room is checked for every matched title. With 10 rooms and 2 titles that is 20
      // lookups, and an entry is saved only for each pair that passes the checks.
      List<Room> roomsList = ACHelper.GetAllRooms();
      foreach (Room room in roomsList)
      {
        foreach (var xmlParameter in RoomsProjectParametersToDelete)
        {
          var parameterTitle = xmlParameter.Title;
          var roomParameter = ACVersionHandler.GetParameterUsingName(room, parameterTitle);
          if (roomParameter is null) continue;
          if (roomParameter.IsReadOnly) continue;
          if (roomParameter.IsShared) continue;

          var acParameter = new ACParameter() { Element = room, Category = ACHelper.kCategoryUpperRooms, Name = parameterTitle, Value = roomParameter.AsString() };
          RoomParametersListToUpdate.Add(acParameter);
        }
      }
    }

    private void SaveFloorProjectParametersValues()
    {
      if (FloorsProjectParametersToDelete.Count == 0)
        return;
      // Same nested pass as for rooms, over the plan elements that ACHelper returns.
      var floorsList = ACHelper.GetAllViewPlansOrFloorPlansAsElements(ACApplication.Document);
      foreach (var floor in floorsList)
      {
        foreach (var xmlParameter in FloorsProjectParametersToDelete)
        {
          var parameterTitle = xmlParameter.Title;
          var floorParameter = ACVersionHandler.GetParameterUsingName(floor, parameterTitle);
          if (floorParameter is null) continue;
          if (floorParameter.IsReadOnly) continue;
          if (floorParameter.IsShared) continue;

          var acParameter = new ACParameter() { Element = floor, Category = ACHelper.kCategoryUpperFloorPlans, Name = parameterTitle, Value = floorParameter.AsString() };
          FloorParametersListToUpdate.Add(acParameter);
        }
      }
    }

    /// <summary>
    /// Titles of every category are resolved on the project information, where the scan found them.
    /// The document element with that parameter's Id is then deleted. The caller must have started
    /// a transaction.
    /// </summary>
    private void DeleteParameters(List<ACXmlParameter> pParametersList)
    {
      ProjectInfo projectInfo = ACApplication.Document.ProjectInformation;
      foreach (var xmlParameter in pParametersList)
      {
        var parameterTitle = xmlParameter.Title;
        var parameter = ACVersionHandler.GetParameterUsingName(projectInfo, parameterTitle);
        if (!(parameter is null)) ACApplication.Document.Delete(parameter.Id);
      }
    }

    private void UpdatePropertyAndBuildingProjectParametersValues()
    {
      if (PropertyAndBuildingProjectParametersListToUpdate.Count == 0)
        return;
      foreach (var ACParameter in PropertyAndBuildingProjectParametersListToUpdate)
      {
        UpdateParameter(ACParameter);
      }
    }

    private void UpdateRoomProjectParametersValues()
    {
      if (RoomParametersListToUpdate.Count == 0)
        return;
      foreach (var ACParameter in RoomParametersListToUpdate)
      {
        UpdateParameter(ACParameter);
      }
    }

    private void UpdateFloorProjectParametersValues()
    {
      if (FloorParametersListToUpdate.Count == 0)
        return;
      foreach (var ACParameter in FloorParametersListToUpdate)
      {
        UpdateParameter(ACParameter);
      }
    }

    /// <summary>
    /// The parameter is looked up by name at update time rather than kept from the save step,
    /// because the earlier parameter was deleted. The method returns silently when the name is
    /// missing, read-only or shared.
    /// </summary>
    private void UpdateParameter(ACParameter pACParameter)
    {
      var parameter = ACVersionHandler.GetParameterUsingName(pACParameter.Element, pACParameter.Name);
      if (parameter is null) return;
      if (parameter.IsReadOnly) return;
      if (parameter.IsShared) return;
      parameter.Set(pACParameter.Value);
    }

    /// <summary>
    /// True when any entry in the list has exactly this title, compared case-sensitively.
    /// </summary>
    private bool isParameterExist(List<ACXmlParameter> pXmlParametersList, string parameterName)
    {
      var result = pXmlParametersList.Exists(p => p.Title == parameterName);
      return result;
    }
  }
}
