/*
 * Static helpers for a Revit add-in that show message boxes, hand out padded sequence ids, collect
 * model elements, read extensible-storage strings and filter XML-loaded parameter definitions.
 * Most element collectors keep only elements for which ACVersionHandler.GetLevel returns a level,
 * and some also need an exact level elevation. Area classification reads strings stored on
 * elements under the PELRAZO_AREA schema and maps them to AreaType values. The parameter filters
 * work on an ACXmlParameters object that DeserializeFromXmlForXmlParameters builds, so that load
 * comes first. The static id counter and Settings are shared by every caller in the process.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Windows.Forms;
using View = Autodesk.Revit.DB.View;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using Microsoft.Win32;

namespace Pelrazo.Classes
{
	public class ACHelper
	{
		/// <summary>
		/// Caption used by every message box below.
		/// </summary>
		public static string kProjectName		= "Fi2XML";

		/// <summary>
		/// Starts as null and is not assigned anywhere in this class.
		/// </summary>
		public static ACSettings Settings		= null;

		/// <summary>
		/// Name that GetStoredDataInElement looks for among all loaded extensible-storage schemas.
		/// </summary>
		private static string kSchemaNamePELRAZO_AREA = "PELRAZO_AREA";
		/// <summary>
		/// Schema field names (kAreaType, kViewPlan, kRoomId) and the string values stored in the
		/// area-type field; GetAreaType and GetAreaTypeString translate between these values and
		/// AreaType.
		/// </summary>
		public static string kAreaType = "AREA_TYPE";
		public static string kViewPlan = "VIEW_PLAN";
		public static string kRoomId = "ROOM_ID";
		public static string kAreaTypeBRA = "AREA_TYPE_BRA";
		public static string kAreaTypeBTA = "AREA_TYPE_BTA";
		public static string kAreaTypeNTA = "AREA_TYPE_NTA";
		public static string kAreaTypeNone = "AREA_TYPE_NONE";
		/// <summary>
		/// Serves as both the field name and the value that marks the flag as set; IsSISAreaExist
		/// compares the stored string with the value constant.
		/// </summary>
		public static string kSISAreaExist = "SISAREA_EXIST";
		public static string kSISAreaExistValue = "SISAREA_EXIST";
		
		public static string kTitleTypeUpperAreaBRA = "AREABRA";
		public static string kTitleTypeUpperAreaBTA = "AREABTA";
		public static string kTitleTypeUpperAreaNTA = "AREANTA";
		public static string kTitleTypeUpperAREASTANDARD = "AREASTANDARD";
		public static string kTitleTypeGUIDUpper = "GUID";
		public static string kTitleTypeIDorCodeUpper = "ID";
		public static string kTitleTypeTitleUpper = "TITLE";
		public static string kTitleTypeOtherUpper = "OTHER";
		public static string kTitleTypeGeneralUpper = "GENERAL";

		public static string kGUID = "GUID";

		public static string kSpaceGUIDColon = " GUID:";
		public static string kSpaceTitle = " Title";
		public static string kSpaceCode = " Code";

		public static string kBtnGenerate = "btnGenerate";
		public static string kTxtTextBox = "txtTextBox";
		public static string kBtnClear = "btnClear";
		public static string kLblFloor = "lblFloor";
		public static string kCmbCheckbox = "cmbCheckbox";
		public static string kTxtMgmtGUID = "txtMgmtGUID";
		public static string kTxtBuildingGUID = "txtBuildingGUID";

		/// <summary>
		/// Upper-case category names; the XML filters below upper-case each parameter's Category
		/// and compare it with these.
		/// </summary>
		public static string kCategoryUpperRooms = "ROOMS";
		public static string kCategoryUpperWalls = "WALLS";
		public static string kCategoryUpperWindows = "WINDOWS";
		public static string kCategoryUpperDoors = "DOORS";
		public static string kCategoryUpperCaseworks = "CASEWORKS";
		public static string kCategoryUpperPlumbingFixtures = "PLUMBING FIXTURES";
		public static string kCategoryUpperElectricalEquipments = "ELECTRICAL EQUIPMENTS";
		public static string kCategoryUpperFloorPlans = "FLOOR PLANS";
		public static string kCategoryUpperProjectInformation = "PROJECT INFORMATION";

		
		public static string kTitleTypeUpperReference = "REFERENCE";
		public static string kTitleTypeUpperMessageTypeVerb = "MESSAGETYPEVERB";
		public static string kTitleTypeUpperMessageTypeNoun = "MESSAGETYPENOUN";

		public static string INPUTFILES = "Input Files";
		public static string DOWNLOADED_FILES = "Downloaded Files";

		/// <summary>
		/// Last id handed out by GetNewIdString, kept in a static field and shared across all
		/// callers.
		/// </summary>
		public static long CurrentIdNumber
		{
			get { return _idNumber; }
			set { _idNumber = value; }
		}

		private static long _idNumber;

		/// <summary>
		/// Width that GetNewIdString left-pads ids to with zeros.
		/// </summary>
		private static int knTotalDigits = 8;

		public static string PELRAZOPARAMETERSXML = "Pelrazo_Parameters.xml";
		public static string Version = "1.002";

		public static bool IsDebug = false;

		public static void ShowMessageInformation(string message)
		{
			MessageBox.Show(message, kProjectName, MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		public static void ShowMessageWarning(string message)
		{
			MessageBox.Show(message, kProjectName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		public static void ShowMessageExclamation(string message)
		{
			MessageBox.Show(message, kProjectName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		/// <summary>
		/// Exceptions whose message contains the marker "ERROR CODE: 00001" get a short connection
		/// hint instead of the message and stack trace.
		/// </summary>
		public static void ShowExceptionInfo(Exception pException)
		{
			string message = "";
			
			if ( pException.Message.Contains("ERROR CODE: 00001"))
			{
				message = "Please check your internet connection and try again!";
			}
			else
			{
				message = kProjectName + " Exception Error: \n" + pException.Message + "\n\nTechnical Info:\n" + pException.StackTrace;
			}
			
			MessageBox.Show(message, kProjectName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		public static void ShowLicenseMessageYouAreNotAuthorized()
		{
			MessageBox.Show("Sorry, You are not authorized to use this application", kProjectName, MessageBoxButtons.OK, MessageBoxIcon.Stop);
		}
		
		/// <summary>
		/// Increments the shared counter first, then left-pads it with zeros to knTotalDigits.
		/// Example: with CurrentIdNumber 41 it becomes 42, n = 8 - 2 = 6, and the result is
		/// "00000042". A number of nine or more digits gives n ≤ 0, the loop does not run, and the
		/// id comes back unpadded.
		/// </summary>
		public static string GetNewIdString()
		{
			string str = "";
			CurrentIdNumber++;
			int n = knTotalDigits - CurrentIdNumber.ToString().Length;
			str = "";
			for (int i = 1; i <= n; i++)
			{
				str += "0";
			}
			str += CurrentIdNumber.ToString();
			return str;
		}

		/// <summary>
		/// Reads from ACApplication.Document rather than from a parameter, so that document has to
		/// be set before this is called.
		/// </summary>
		public static List<Level> GetAllLevels()
		{
			FilteredElementCollector collector = new FilteredElementCollector(ACApplication.Document);
			FilteredElementIterator iterator = collector.OfClass(typeof(Level)).GetElementIterator();
			List<Level> listLevels = collector.Select(e => e as Level).ToList();
			return listLevels;
		}
		
		/// <summary>
		/// Returns every Room among the spatial elements of ACApplication.Document without checking
		/// its level, unlike the overload that takes a Document.
		/// </summary>
		public static List<Room> GetAllRooms()
		{
			FilteredElementCollector collector = new FilteredElementCollector(ACApplication.Document);
			FilteredElementIterator iterator = collector.OfClass(typeof(SpatialElement)).GetElementIterator();
			List<Room> listRooms = collector.Where(e => e is Room).Select(e => e as Room).ToList();
			return listRooms;
		}

		/// <summary>
		/// Keeps Rooms whose level, found through ACVersionHandler.GetLevel, has an Elevation
		/// exactly equal to the argument. Elements without a level are dropped.
		/// </summary>
		public static List<Room> GetAllRoomsForLevelElevation(double levelElevation)
		{
			FilteredElementCollector collector = new FilteredElementCollector(ACApplication.Document);
			List<Element> spacesList = collector.OfClass(typeof(SpatialElement)).ToList();
			List<Room> listRooms = spacesList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Room && c.pLevel != null && c.pLevel.Elevation == levelElevation)
				.Select(c=>c.e as Room).ToList();
			return listRooms;
		}

		/// <summary>
		/// Keeps only Rooms that have a level; room objects with no level are left out.
		/// </summary>
		public static List<Room> GetAllRooms(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> spacesList = collector.OfClass(typeof(SpatialElement)).ToList();
			List<Room> listRooms = spacesList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Room && c.pLevel != null)
				.Select(c=>c.e as Room).ToList();
			return listRooms;
		}

		/// <summary>
		/// Same filter as GetAllRooms(Document), with the results typed as Element.
		/// </summary>
		public static List<Element> GetAllRoomsAsElements(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> spacesList = collector.OfClass(typeof(SpatialElement)).ToList();
			List<Element> listRooms = spacesList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Room && c.pLevel != null)
				.Select(c=>c.e).ToList();
			
			return listRooms;
		}

		/// <summary>
		/// Adds a third condition: rooms whose Location is null are also dropped.
		/// </summary>
		public static List<Element> GetAllRoomsWithLocationNotNullAsElements(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> spacesList = collector.OfClass(typeof(SpatialElement)).ToList();
			List<Element> listRooms = spacesList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Room && c.pLevel != null && c.e.Location != null)
				.Select(c=>c.e).ToList();
			
			return listRooms;
		}

		/// <summary>
		/// Area counterpart of GetAllRoomsForLevelElevation: same exact elevation match on
		/// ACApplication.Document.
		/// </summary>
		public static List<Area> GetAllAreasForLevelElevation(double levelElevation)
		{
			FilteredElementCollector collector = new FilteredElementCollector(ACApplication.Document);
			List<Element> spacesList = collector.OfClass(typeof(SpatialElement)).ToList();
			List<Area> listAreas = spacesList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Area && c.pLevel != null && c.pLevel.Elevation == levelElevation)
				.Select(c=>c.e as Area).ToList();
			return listAreas;
		}

		/// <summary>
		/// Collector narrowed to placed, view-independent FamilyInstances. The LINQ step then keeps
		/// those with a level whose category display name is one of the four listed names, compared
		/// by exact string.
		/// </summary>
		public static List<Element> GetAllDoorsWindowsMechEquipmentsAsElementsCaseworks(Document pDocument)
		{
			FilteredElementCollector targetElements = new FilteredElementCollector(pDocument);
			targetElements = targetElements
				.WhereElementIsNotElementType()
				.WhereElementIsViewIndependent()
				.OfClass(typeof(FamilyInstance));
			
			List<Element> listElements = targetElements.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is FamilyInstance && c.pLevel != null && ( c.e.Category.Name == "Doors" || c.e.Category.Name == "Windows" || c.e.Category.Name == "Mechanical Equipment" || c.e.Category.Name == "Casework") )
				.Select(c=>c.e).ToList();
			
			return listElements;
		}

		/// <summary>
		/// Same collector chain as above, keeping only the "Casework" category and typing the
		/// results as FamilyInstance.
		/// </summary>
		public static List<FamilyInstance> GetAllCaseworks(Document pDocument)
		{
			FilteredElementCollector targetElements = new FilteredElementCollector(pDocument);
			targetElements = targetElements
				.WhereElementIsNotElementType()
				.WhereElementIsViewIndependent()
				.OfClass(typeof(FamilyInstance));
			
			List<FamilyInstance> listElements = targetElements.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is FamilyInstance && c.pLevel != null && c.e.Category.Name == "Casework")
				.Select(c=>c.e as FamilyInstance).ToList();
			
			return listElements;
		}

		public static List<Element> GetAllWindowsAsElements(Document pDocument)
		{
			return GetAllWindowsOrDoorsAsElements(pDocument, "Windows");
		}
		
		public static List<Element> GetAllDoorsAsElements(Document pDocument)
		{
			return GetAllWindowsOrDoorsAsElements(pDocument, "Doors");
		}
		
		/// <summary>
		/// Goes through the general category helper with "Mechanical Equipment".
		/// </summary>
		public static List<Element> GetAllRadiatorOrHeatersAsElements(Document pDocument)
		{
			return GetAllWindowsOrDoorsAsElements(pDocument, "Mechanical Equipment");
		}
		
		/// <summary>
		/// Shared by the window, door and mechanical-equipment wrappers. The category argument is
		/// compared with Category.Name exactly, so it has to match the display name including case.
		/// </summary>
		public static List<Element> GetAllWindowsOrDoorsAsElements(Document pDocument, string category)
		{
			FilteredElementCollector targetElements = new FilteredElementCollector(pDocument);
			targetElements = targetElements
				.WhereElementIsNotElementType()
				.WhereElementIsViewIndependent()
				.OfClass(typeof(FamilyInstance));
			
			List<Element> listElements = targetElements.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is FamilyInstance && c.pLevel != null && c.e.Category.Name == category)
				.Select(c=>c.e).ToList();
			
			return listElements;
		}

		/// <summary>
		/// Keeps walls that have a level and whose level Elevation exactly equals levelElevation.
		/// </summary>
		public static List<Wall> GetAllWalls(Document pDocument, double levelElevation)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> wallsList = collector.OfClass(typeof(Wall)).ToList();
			List<Wall> listWalls	= wallsList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Wall && c.pLevel != null && (c.pLevel.Elevation == levelElevation))
				.Select(c=>c.e as Wall).ToList();
			return listWalls;
		}

		/// <summary>
		/// Keeps all walls that have a level, with no elevation check.
		/// </summary>
		public static List<Element> GetAllWallsAsElements(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> wallsList = collector.OfClass(typeof(Wall)).ToList();
			List<Element> listWalls	= wallsList.Select(e=>new{e, pLevel = ACVersionHandler.GetLevel(e)})
				.Where(c=>c.e is Wall && c.pLevel != null)
				.Select(c=>c.e).ToList();
			return listWalls;
		}
		
		/// <summary>
		/// Ceilings are not filtered by level here.
		/// </summary>
		public static List<Ceiling> GetAllCeilings(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> ceilingsList = collector.OfClass(typeof(Ceiling)).ToList();
			List<Ceiling> listCeilings = ceilingsList.Where(e=>e is Ceiling)
				.Select(e=>e as Ceiling).ToList();
			return listCeilings;
		}
		
		/// <summary>
		/// Returns every View-class element, templates included, with no further filter.
		/// </summary>
		public static List<Element> GetAllViewsAsElements(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> listElements = collector.OfClass(typeof(View)).ToList();
			return listElements;
		}

		public static List<ViewPlan> GetAllViewPlans(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> viewPlansList = collector.OfClass(typeof(ViewPlan)).ToList();
			List<ViewPlan> listViewPlans = viewPlansList.Where(e=>e is ViewPlan).Select(e=>e as ViewPlan).ToList();
			return listViewPlans;
		}
		
		/// <summary>
		/// Same query as GetAllViewPlans, left as Element.
		/// </summary>
		public static List<Element> GetAllViewPlansOrFloorPlansAsElements(Document pDocument)
		{
			FilteredElementCollector collector = new FilteredElementCollector(pDocument);
			List<Element> viewPlansList = collector.OfClass(typeof(ViewPlan)).ToList();
			return viewPlansList;
		}

		/// <summary>
		/// Folder containing the running add-in assembly.
		/// </summary>
		public static string GetDllPath()
		{
			return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
		}

		/// <summary>
		/// Goes one level above the assembly folder: if the DLL sits in A\bin, the result is
		/// A\Input Files.
		/// </summary>
		public static string GetInputFilesPath()
		{
			return Path.GetDirectoryName(GetDllPath()) + "\\" + INPUTFILES;
		}
		
		public static string GetDownloadedFilesPath()
		{
			return Path.GetDirectoryName(GetDllPath()) + "\\" + DOWNLOADED_FILES;
		}

		/// <summary>
		/// Revit stores areas internally in square feet; the value is converted with the
		/// SquareFeetToSquareMeter extension. A missing parameter gives 0.
		/// </summary>
		public static double GetAreaParameterValueAsDouble(Element pElement, string parameterName)
		{
			double areaValue = 0;
			
			Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, parameterName);
			if ( parameter != null)
			{
				areaValue = parameter.AsDouble().SquareFeetToSquareMeter();
			}
			
			return areaValue;
		}

		/// <summary>
		/// Returns "" when no parameter with that name is found on the element.
		/// </summary>
		public static string GetParameterValueString(Element pElement, string parameterName)
		{
			string parameterValue = "";
			
			Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, parameterName);
			if ( parameter != null)
			{
				parameterValue = parameter.AsString();
			}
			
			return parameterValue;
		}

		/// <summary>
		/// Returns the ParameterValue of whatever GetParameterInfo gives back for the name.
		/// </summary>
		public static string GetParameterValueString(List<ACParameterInfo> pParametersInfoList, string parameterName)
		{
			ACParameterInfo pParameterInfo = GetParameterInfo(pParametersInfoList, parameterName);
			if ( pParameterInfo != null)
			{
				return pParameterInfo.ParameterValue;
			}
			else
			{
				return "";
			}
		}

		/// <summary>
		/// Matches ParameterName exactly and case-sensitively, and the first match wins. With no
		/// match it returns a freshly constructed ACParameterInfo instead of null.
		/// </summary>
		public static ACParameterInfo GetParameterInfo(List<ACParameterInfo> pParametersInfoList, string parameterName)
		{
			ACParameterInfo pParameterInfo = pParametersInfoList.FirstOrDefault(p=>p.ParameterName == parameterName);
			if ( pParameterInfo == null)
			{
				pParameterInfo = new ACParameterInfo();
			}
			
			return pParameterInfo;
		}

		/// <summary>
		/// Reads the area-type field from the element's PELRAZO_AREA entity. A missing schema or
		/// entity gives null, which GetAreaType maps to None.
		/// </summary>
		public static AreaType GetAreaTypeFromElement(Element pElement)
		{
			string areaTypeValue = GetStoredDataInElement(pElement, ACHelper.kAreaType);
			AreaType areaType = GetAreaType(areaTypeValue);
			return areaType;
		}

		public static string GetViewPlanNameFromElement(Element pElement)
		{
			string viewPlanName = GetStoredDataInElement(pElement, ACHelper.kViewPlan);
			
			return viewPlanName;
		}

		/// <summary>
		/// Any value other than the three stored markers, null included, becomes AreaType.None.
		/// </summary>
		public static AreaType GetAreaType(string areaTypeValue)
		{
			AreaType areaType = AreaType.None;
			
			if ( areaTypeValue == ACHelper.kAreaTypeBRA)
			{
				areaType = AreaType.BRA;
			}
			else if ( areaTypeValue == ACHelper.kAreaTypeBTA)
			{
				areaType = AreaType.BTA;
			}
			else if ( areaTypeValue == ACHelper.kAreaTypeNTA)
			{
				areaType = AreaType.NTA;
			}
			return areaType;
		}
		
		/// <summary>
		/// Inverse of GetAreaType. None or any other value gives "", so storing that string and
		/// reading it back yields None again.
		/// </summary>
		public static string GetAreaTypeString(AreaType areaType)
		{
			string areaTypeValue = "";
			switch ( areaType)
			{
				case AreaType.BRA:
					areaTypeValue = kAreaTypeBRA;
					break;
				case AreaType.BTA:
					areaTypeValue = kAreaTypeBTA;
					break;
				case AreaType.NTA:
					areaTypeValue = kAreaTypeNTA;
					break;
			}
			return areaTypeValue;
		}

		/// <summary>
		/// Looks up the schema by name among all schemas loaded in the session. Returns null when
		/// the schema is not loaded or the element has no valid entity for it, so callers must
		/// allow for null.
		/// </summary>
		public static string GetStoredDataInElement(Element pElement, string fieldName)
		{
			IList<Schema> schemaList = Schema.ListSchemas();
			Schema schema = schemaList.FirstOrDefault(s=>s.SchemaName.Equals(kSchemaNamePELRAZO_AREA));
			
			if (schema != null)
			{
				Entity entity = pElement.GetEntity(schema);
				
				if (entity.IsValid())
				{
					string strData = entity.Get<string>(schema.GetField(fieldName));
					return strData;
				}
			}
			
			return null;
		}

		/// <summary>
		/// Returns true only when the stored string equals the marker value; a missing schema, a
		/// missing entity or any other string gives false.
		/// </summary>
		public static bool IsSISAreaExist(Element pElement)
		{
			string strData = GetStoredDataInElement(pElement, kSISAreaExist);
			
			return (strData == kSISAreaExistValue);
		}
		
		public static bool IsDotNetFramework4_5Exist()
		{
			string subkey = @"SOFTWARE\Microsoft\NET Framework Setup\NDP";
			
			// Opens the .NET setup key under HKEY_LOCAL_MACHINE for reading and lists its version
			// subkeys.
			RegistryKey ndpKey = Registry.LocalMachine.OpenSubKey(subkey);
			string[] installedVersionNames = ndpKey.GetSubKeyNames();
			
			// 4.0 has a v4 key too; 4.5 and later give v4\Full a Release of at least 378389.
			RegistryKey fullKey = ndpKey.OpenSubKey(@"v4\Full");
			// Release is read with a default of 0, so a v4\Full key without a Release value gives
			// 0 < 378389 and false. A Release of 378389 or higher gives true.
			bool versionFound = installedVersionNames.Contains("v4") && fullKey != null && Convert.ToInt32(fullKey.GetValue("Release", 0)) >= 378389;
			// Both registry keys are closed before returning.
			if (fullKey != null) fullKey.Close();
			ndpKey.Close();
			
			if (!versionFound)
			{
				return false;
			}
			else
			{
				return true;
			}
		}

		/// <summary>
		/// Category matching upper-cases the stored value, so "Project Information" in any casing
		/// counts.
		/// </summary>
		public static List<ACXmlParameter> GetProjectInfoAllParametersList(ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> projectInfoList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation).ToList();
			
			return projectInfoList;
		}

		public static List<ACXmlParameter> GetManagementParametersList(ACXmlParameters pXmlParameters)
		{
			// TitleType prefixes are compared after upper-casing, so "Management GUID" and
			// "MANAGEMENTID" both match.
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && p.TitleType.ToUpper().StartsWith("MANAGEMENT")).ToList();
			return parameterList;
		}
		
		public static List<ACXmlParameter> GetBuildingParametersList(ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && p.TitleType.ToUpper().StartsWith("BUILDING")).ToList();
			return parameterList;
		}

		public static ACXmlParameter GetBuildingGUIDParameter(ACXmlParameters pXmlParameters)
		{
			// Looks for a project-information entry whose title type starts with BUILDING and ends
			// with GUID, e.g. "BuildingGUID". SingleOrDefault returns null if there is none and
			// throws InvalidOperationException if two entries match.
			ACXmlParameter parameter = pXmlParameters.XmlParametersList.SingleOrDefault(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && p.TitleType.ToUpper().StartsWith("BUILDING") && p.TitleType.ToUpper().EndsWith(kTitleTypeGUIDUpper) );
			return parameter;
		}
		
		public static List<ACXmlParameter> GetPropertyAndBuildingParametersList(ACXmlParameters pXmlParameters)
		{
			// Union of the PROPERTY and BUILDING prefix filters, kept in the file's own order.
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && (p.TitleType.ToUpper().StartsWith("PROPERTY") || p.TitleType.ToUpper().StartsWith("BUILDING"))).ToList();
			return parameterList;
		}

		public static List<ACXmlParameter> GetPropertyParametersList(ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && p.TitleType.ToUpper().StartsWith("PROPERTY")).ToList();
			return parameterList;
		}
		
		public static ACXmlParameter GetPropertyGUIDParameter(ACXmlParameters pXmlParameters)
		{
			// Property counterpart of GetBuildingGUIDParameter; more than one matching entry also
			// throws here.
			ACXmlParameter parameter = pXmlParameters.XmlParametersList.SingleOrDefault(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && p.TitleType.ToUpper().StartsWith("PROPERTY") && p.TitleType.ToUpper().EndsWith(kTitleTypeGUIDUpper) );
			return parameter;
		}

		public static List<ACXmlParameter> GetReferenceParametersList(ACXmlParameters pXmlParameters)
		{
			// Title type has to equal REFERENCE after upper-casing; prefixes do not count.
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && (p.TitleType.ToUpper() == kTitleTypeUpperReference) ).ToList();
			return parameterList;
		}

		public static ACXmlParameter GetMessageTypeVerbParameter(ACXmlParameters pXmlParameters)
		{
			// Returns the first entry whose title type equals MESSAGETYPEVERB, or null; extra
			// matches are ignored.
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && (p.TitleType.ToUpper() == kTitleTypeUpperMessageTypeVerb) ).ToList();
			ACXmlParameter parameter = parameterList.FirstOrDefault();
			return parameter;
		}
		
		public static ACXmlParameter GetMessageTypeNounParameter(ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> parameterList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperProjectInformation && (p.TitleType.ToUpper() == kTitleTypeUpperMessageTypeNoun) ).ToList();
			ACXmlParameter parameter = parameterList.FirstOrDefault();
			return parameter;
		}

		
		public static List<ACXmlParameter> GetFloorParametersList(ACXmlParameters pXmlParameters)
		{
			// Entries categorised as FLOOR PLANS, in any casing.
			List<ACXmlParameter> floorList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperFloorPlans).ToList();
			
			return floorList;
		}

		public static List<ACXmlParameter> GetRoomParametersList(ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> roomList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperRooms).ToList();
			
			return roomList;
		}
		
		/// <summary>
		/// Title comparison is case-insensitive on both sides, and the first matching entry wins.
		/// </summary>
		public static ACXmlParameter GetParameterSingle(string parameterTitle, ACXmlParameters pXmlParameters)
		{
			List<ACXmlParameter> parametersList = pXmlParameters.XmlParametersList.Where(p=>p.Title.ToUpper() == parameterTitle.ToUpper()).ToList();
			return parametersList.FirstOrDefault();
		}

		public static ACXmlParameter GetGUIDParameterSingle(string categoryUpper, ACXmlParameters pXmlParameters)
		{
			// Returns the first entry of the given category whose title type is exactly GUID;
			// categoryUpper has to be passed already upper-cased, because only the stored value
			// gets upper-cased.
			List<ACXmlParameter> parametersList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == categoryUpper && p.TitleType.ToUpper() == kTitleTypeGUIDUpper).ToList();
			return parametersList.FirstOrDefault();
		}
		
		public static List<ACXmlParameter> GetGUIDParametersMultiple(string categoryUpper, ACXmlParameters pXmlParameters)
		{
			// Same match as GetGUIDParameterSingle but returns all hits.
			List<ACXmlParameter> parametersList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == categoryUpper && p.TitleType.ToUpper() == kTitleTypeGUIDUpper).ToList();
			return parametersList;
		}

		public static List<ACXmlParameter> GetClassListParameters(ACXmlParameters pXmlParameters, string pXmlFileWithUrlClassList)
		{
			// ClassList is compared exactly and case-sensitively with the given string.
			List<ACXmlParameter> classesParametersList = pXmlParameters.XmlParametersList.Where(p=>p.ClassList == pXmlFileWithUrlClassList).ToList();
			return classesParametersList;
		}

		public static List<ACXmlParameter> GetRoomsWithClassListParameters(ACXmlParameters pXmlParameters, string pXmlFileWithUrlClassList)
		{
			// Same ClassList match, limited to the ROOMS category.
			List<ACXmlParameter> classesParametersList = pXmlParameters.XmlParametersList.Where(p=>p.Category.ToUpper() == kCategoryUpperRooms && p.ClassList == pXmlFileWithUrlClassList).ToList();
			return classesParametersList;
		}

		/// <summary>
		/// Returns the display names of all of the element's parameters, sorted; names that occur
		/// twice stay twice.
		/// </summary>
		public static List<string> GetParametersList(Element pElement)
		{
			List<string> parameterNameList = new List<string>();
			
			ParameterSet parameters = pElement.Parameters;
			foreach(Parameter parameter in parameters)
			{
				parameterNameList.Add(parameter.Definition.Name);
			}
			
			parameterNameList.Sort();
			
			return parameterNameList;
		}
		
		/// <summary>
		/// Keeps only parameters in the Identity Data group, then sorts their names.
		/// </summary>
		public static List<string> GetParametersListOfGroupIdentityData(Element pElement)
		{
			List<string> parameterNameList = new List<string>();
			
			ParameterSet parameters = pElement.Parameters;
			foreach(Parameter parameter in parameters)
			{
				if ( parameter.Definition.ParameterGroup == BuiltInParameterGroup.PG_IDENTITY_DATA)
				{
					parameterNameList.Add(parameter.Definition.Name);
				}
			}
			
			parameterNameList.Sort();
			
			return parameterNameList;
		}

		public static ViewPlan GetViewPlanFromLevelId(ElementId pLevelId, List<ViewPlan> pViewPlansList)
		{
			// Views without a generating level have GenLevel null and are skipped. The first plan
			// in list order whose level id matches is returned, or null.
			ViewPlan viewPlan = pViewPlansList.Select(vp=>new{vp, level = vp.GenLevel}).Where(c=>c.level != null && c.level.Id == pLevelId).Select(c=>c.vp).FirstOrDefault();
			return viewPlan;
		}

		/// <summary>
		/// A null element gives false instead of a lookup.
		/// </summary>
		public static bool IsParameterExistToElement(Element pElement, string parameterName)
		{
			bool isParameterExist = false;
			if ( pElement != null)
			{
				Parameter parameter = ACVersionHandler.GetParameterUsingName(pElement, parameterName);
				if ( parameter != null)
				{
					isParameterExist = true;
				}
			}
			return isParameterExist;
		}

		/// <summary>
		/// Reads the parameter XML into ACXmlParameters. Any failure (missing file, unreadable XML,
		/// schema mismatch) is caught and gives null, so callers must check the result before using
		/// the filters above.
		/// </summary>
		public static ACXmlParameters DeserializeFromXmlForXmlParameters(string xmlPathFile)
		{
			ACXmlParameters pXmlParameters = null;

			try
			{
				using (FileStream fStream = new FileStream(xmlPathFile, FileMode.Open, FileAccess.Read))
				{
					XmlSerializer reader = new XmlSerializer(typeof(ACXmlParameters));
					pXmlParameters = (ACXmlParameters)reader.Deserialize(fStream);
					fStream.Close();
				}
			}
			catch
			{
			}
			
			return pXmlParameters;
		}
	}
}
