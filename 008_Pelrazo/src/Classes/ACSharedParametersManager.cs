/*
 * Binds shared parameters from one named group of a shared parameter file as instance parameters
 * to rooms, walls, doors and other model categories. The constructor points the application at a
 * file four folders above the add-in path and creates the file and group if needed, so every later
 * call finds its definitions there. Each category method leads into AddParametersToCategory, which
 * merges a new category into an existing binding of the same definition instead of replacing it.
 * No transaction is opened here, so callers must have one running.
 */
using Galberix.Fi2express;
using Document = Autodesk.Revit.DB.Document;
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Analysis;
using Autodesk.Revit.UI;

namespace Pelrazo.Classes
{
    public class ACSharedParametersManager
    {//-->ACSharedParametersManager

        //-->Constants
        const string _kSharedParametersFileName = "Pelrazo_SharedParameters.txt";
        const string _kSharedParametersGroupName = "PelrazoParameters";
        //<--Constants

        //-->Members
        DefinitionGroup _DefinitionGroupParameters = null;
        UIDocument _UIDocument = null;
        Document _Document = null;
        //<--Members
       
        //-->Properties
        DefinitionGroup DefinitionGroupParameters
        {
            get
            {
                return _DefinitionGroupParameters;
            }
            set 
            { 
                _DefinitionGroupParameters = value;
            }
        }
        UIDocument UIDocument
        {
            get
            {
                return _UIDocument;
            }
            set
            { 
                _UIDocument = value;
            }
        }
        Document Document
        {
            get
            {
                return _Document;
            }
            set 
            {
                _Document = value;
            }
        }
        //<--Properties

        //-->Constructors
        public ACSharedParametersManager(UIDocument pUIDocument)
        {
            UIDocument = pUIDocument;
            Document = UIDocument.Document;
            // Runs at construction, so creating this manager alone switches the application's
            // shared parameter file for the session.
            DefinitionGroupParameters = CreateParametersFileAndGroupIfDoesNotExist();
        }
        //<--Constructors

        #region Methods for creating/binding shared parameters in model
        public void AddParametersToAllRooms(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Rooms);
        }
        public void AddParametersToAllWalls(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Walls);
        }
        public void AddParametersToAllWindows(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Windows);
        }
        public void AddParametersToAllDoors(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Doors);
        }
        public void AddParametersToAllCaseworks(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Casework);
        }
        public void AddParametersToAllPlumbingFixtures(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_PlumbingFixtures);
        }
        public void AddParametersToAllElectricalEquipments(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_ElectricalEquipment);
        }
        public void AddParametersToAllFloors(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Floors);
        }
        public void AddParametersToAllCeilings(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Ceilings);
        }
        public void AddParametersToAllColumns(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Columns);
        }
        public void AddParametersToAllFloorPlans(List<ACParameterInfo> pParametersInfoList)
        {
            // Binds to the OST_Views category as a whole.
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_Views);
        }
        public void AddParametersToProjectInformation(List<ACParameterInfo> pParametersInfoList)
        {
            AddParametersToCategory(pParametersInfoList, BuiltInCategory.OST_ProjectInformation);
        }
        /// <summary>
        /// Binding changes the model, so a transaction must already be open on Document. Each
        /// parameter gets its own category set, because a failed Insert extends that set with the
        /// categories already bound; a parameter bound to walls and now added to doors ends up
        /// bound to both.
        /// </summary>
        public void AddParametersToCategory(List<ACParameterInfo> pParametersInfoList, BuiltInCategory builtInCategory)
        {
            foreach (ACParameterInfo pParameterInfo in pParametersInfoList)
            {
                CategorySet categorySet = Document.Application.Create.NewCategorySet();
                Category category = Document.Settings.Categories.get_Item(builtInCategory);
                categorySet.Insert(category);

                InstanceBinding instanceBinding = Document.Application.Create.NewInstanceBinding(categorySet);
                Definition dParameterDefinition = CreateOrGetParameterDefinition(pParameterInfo, Document);
                // Insert returns false when the definition already has a binding in the document,
                // and that binding is left untouched.
                bool isBinding = Document.ParameterBindings.Insert(dParameterDefinition, instanceBinding, pParameterInfo.ParameterGroup);
                if (!isBinding)
                {
                    // bound already (to other categories): bind it to those and this one
                    ElementBinding existingBinding = Document.ParameterBindings.get_Item(dParameterDefinition) as ElementBinding;
                    // When no existing binding can be read, the set holds only the new category,
                    // and ReInsert binds the parameter to it alone.
                    if (existingBinding != null)
                        foreach (Category existingCategory in existingBinding.Categories)
                            categorySet.Insert(existingCategory);
                    // The merged binding is always an instance binding, even when the existing one
                    // was a type binding, since it is built with NewInstanceBinding.
                    Document.ParameterBindings.ReInsert(dParameterDefinition, Document.Application.Create.NewInstanceBinding(categorySet), pParameterInfo.ParameterGroup);
                }
            }
        }
        #endregion

        #region Shared parameters file, group and definitions
        private DefinitionGroup CreateParametersFileAndGroupIfDoesNotExist()
        {
            string dllPath = ACHelper.GetDllPath();
            string path = dllPath;
            // Four GetDirectoryName calls drop the last four parts of the path, so X:\p\q\r\s\t
            // becomes X:\p; with fewer levels the result reaches null and Path.Combine throws.
            path = Path.GetDirectoryName(path);
            path = Path.GetDirectoryName(path);
            path = Path.GetDirectoryName(path);
            path = Path.GetDirectoryName(path);

            string filePath = Path.Combine(path, _kSharedParametersFileName);

            // An empty file is created when none exists, so the application has a file to open.
            if (!File.Exists(filePath))
            {
                FileStream fileStream = File.Create(filePath);
                fileStream.Close();
            }

            // This application-wide setting also affects any other code in the session that relies
            // on the shared parameter file.
            Document.Application.SharedParametersFilename = filePath;
            DefinitionFile definitionFile = Document.Application.OpenSharedParameterFile();

            // The group is reused when present and created in the file otherwise.
            DefinitionGroup dGroup = definitionFile.Groups.get_Item(_kSharedParametersGroupName);
            if (dGroup == null)
            {
                dGroup = definitionFile.Groups.Create(_kSharedParametersGroupName);
            }

            if (dGroup == null)
            {
                throw new Exception("Error while getting shared parameters group '" + _kSharedParametersGroupName + "'");
            }

            return dGroup;
        }
        private Definition CreateOrGetParameterDefinition(ACParameterInfo pParameterInfo, Document pFamilyDocument)
        {
            // Lookup is by name within the group, so an existing definition is returned unchanged
            // even if pParameterInfo describes a different type.
            Definition dParameterDefinition = DefinitionGroupParameters.Definitions.get_Item(pParameterInfo.ParameterName);
            if (dParameterDefinition == null)
            {
                dParameterDefinition = ACVersionHandler.CreateDefinition(DefinitionGroupParameters, pParameterInfo);
            }

            if (dParameterDefinition == null)
            {
                throw new Exception("Error while creating shared parameter '" + pParameterInfo.ParameterName + "'");
            }

            return dParameterDefinition;
        }
        #endregion
    }
}
