/*
 * Builds area boundary lines and areas on the active plan view's level for the NTA, BTA and BRA
 * analysis commands, choosing line placement per wall type, command and column shape. CreateArea
 * first reads outside any transaction: rooms at the level elevation, the walls bounding them (one
 * ACWallInfo per wall, with its adjacent rooms), and for NTA the door and window openings of
 * interior walls. Inside one transaction it then deletes the previous lines and areas for this
 * level and view and marks each wall's department and shaft flags. Curves are gathered into a
 * single list from room separation lines, walls and columns, then drawn and turned into areas. All
 * steps share static ACHelper state (CurrentCommand, IsCancelledOperation, the progress form,
 * AllWallsDictionary), and the department flags must be set before the wall and column steps read
 * them.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Autodesk.Revit.DB;
using Pelrazo.Classes;
using Autodesk.Revit.DB.Architecture;
using Color = System.Drawing.Color;

namespace Pelrazo
{
    public class ACSISAreaRoutines
    {
        Element SelectedElement;
        const double kNewElevation = 1000;
        /// <summary>
        /// Millimetres per foot, the factor between Revit's internal length unit (feet) and
        /// millimetres.
        /// </summary>
        public const double kFootMultiValue = 304.8;

        /// <summary>
        /// Used in feet both as the inset distance from wall and column faces and as a thickness or
        /// radius threshold in the shaft and column code.
        /// </summary>
        const double kDistance_from_WallFace = 0.49212598425196846; //150 mm

        public ACSISAreaRoutines()
        { }

        /// <summary>
        /// Runs main commonds for NTA, BTA, BRA analysis type.
        /// </summary>
        public bool CreateArea()
        {
            // The active view is read as a plan view, and its GenLevel supplies the elevation that
            // selects rooms, walls, room separation lines and columns throughout the run.
            View currentView = ACApplication.Document.ActiveView;
            ViewPlan vp = currentView as ViewPlan;
            Level currentLevel = vp.GenLevel;
            double currentLevelElevation = currentLevel.Elevation;

            // Cancellation and progress state are static on ACHelper, so they are reset before any
            // step runs; every later step polls IsCancelledOperation and stops early.
            ACHelper.IsCancelledOperation = false;
            ACHelper.ProgressDialogInfo = new ACProgressDialogInfo();
            ACHelper.ProgressDialogInfo.InitializeProgressInfo(ACHelper.FrmProgressBar.ProgressBar, ACHelper.FrmProgressBar.Label, ACHelper.FrmProgressBar.ButtonCancel);

            List<Room> roomsList = null;
            List<ACWallInfo> wallInfosList = null;
            try
            {
                // This reading phase runs before the main transaction is started, which matters
                // because GetAllOpenings opens and discards its own transaction per wall and Revit
                // does not allow two transactions to be open at once.
                roomsList = ACHelper.GetAllRoomsForLevelElevation(ACApplication.Document, currentLevelElevation);
                wallInfosList = GetWallInfos(roomsList, currentLevelElevation);
                if (ACHelper.IsCancelledOperation)
                {
                    ACHelper.FrmProgressBar.Close();
                    return false;
                }

                // Openings are gathered only for NTA because only the NTA branch of
                // AddInteriorWallCurves reads OpeningsList.
                if (ACHelper.CurrentCommand == Command.NTA)
                {
                    UpdateOpeningsInfoToInteriorWalls(wallInfosList);
                }

                if (ACHelper.IsCancelledOperation)
                {
                    ACHelper.FrmProgressBar.Close();
                    return false;
                }
            }
            catch (Exception ex)
            {
                // A cancel can surface as an exception from a step in progress, so the error
                // dialog is shown only when the user did not cancel.
                if (!ACHelper.IsCancelledOperation)
                {
                    ACHelper.ShowExceptionInfo(ex);
                }
                ACHelper.FrmProgressBar.Close();
                return false;
            }

            using (Transaction generatedAreaLinesTransaction = new Transaction(ACApplication.Document, "SISArea"))
            {
                try
                {
                    // The failure handler is attached before Start so warnings raised while
                    // deleting and creating elements in this transaction are routed through it.
                    ACFailureHandler.Add(generatedAreaLinesTransaction);
                    generatedAreaLinesTransaction.Start();
                    // Removes the lines and areas a previous run left for this level and view, so
                    // running the command again does not stack duplicates.
                    ACHelper.DeleteModelCurveElements(currentLevel.Name, vp.Name);
                    ACHelper.DeleteAreaElements(currentLevel.Name, vp.Name);

                    // Must run before the wall and column steps, because AddInteriorWallCurves and
                    // GetConnectedWallTypeAndCurve read IsWallAdjacentRoomsDepartmentIsSame set
                    // here.
                    UpdateWallAdjacentRoomDepartmentInfo(wallInfosList);
                    // Returning from inside the using block leaves the transaction uncommitted,
                    // and disposing an uncommitted Revit transaction rolls back the deletions made
                    // above.
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }

                    // Dictionary.Add throws on a repeated key; the list holds each wall id once
                    // because GetWallInfos deduplicates walls across rooms.
                    ACHelper.AllWallsDictionary = new Dictionary<ElementId, ACWallInfo>();
                    foreach (ACWallInfo wallInfo in wallInfosList)
                    {
                        ACHelper.AllWallsDictionary.Add(wallInfo.Wall.Id, wallInfo);
                    }

                    // Every generated curve is placed this far above the level so it lies within
                    // the plan view's visible range.
                    double heightToVisibleInAreaPlan = currentLevelElevation + 3.2808398950131235; //1000 mm
                    SketchPlane spVP = vp.SketchPlane;

                    // lstCurves is the single accumulator: room separation lines first, then wall
                    // lines, then column lines, all drawn together afterwards.
                    List<Curve> lstCurves = GetRoomSeparationLines(currentLevelElevation, heightToVisibleInAreaPlan);
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }

                    GetWallLines(lstCurves, wallInfosList, currentLevelElevation, heightToVisibleInAreaPlan, roomsList);
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }

                    GetFamilyInstanceColumnLines(lstCurves, wallInfosList, currentLevelElevation, heightToVisibleInAreaPlan, roomsList);
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }

                    AddCurveElementsToModel(lstCurves, vp, spVP);
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }

                    // Areas can only be placed once the boundary lines exist, so this follows
                    // AddCurveElementsToModel in the same transaction.
                    int newAreasCount = ACHelper.CreateAreasOnRoomsInViewPlan(currentLevel, vp, roomsList, generatedAreaLinesTransaction);
                    if (ACHelper.IsCancelledOperation)
                    {
                        ACHelper.FrmProgressBar.Close();
                        return false;
                    }
                    ACHelper.FrmProgressBar.Close();

                    if ((generatedAreaLinesTransaction.Commit() == TransactionStatus.Committed))
                    {
                        // Picks the Swedish singular for counts below two, so 0 gives "0 area" and
                        // 1 gives "1 area", while 3 gives "3 areor".
                        string msgToShow = newAreasCount.ToString() + (newAreasCount < 2 ? " area" : " areor") + " har blivit skapade!";
                        ACHelper.ShowInformation(msgToShow);
                    }
                }
                catch (Exception ex)
                {
                    // On any failure inside the transaction all deletions and new lines are
                    // undone, leaving the model as it was before the run.
                    generatedAreaLinesTransaction.RollBack();
                    if (!ACHelper.IsCancelledOperation)
                    {
                        ACHelper.ShowExceptionInfo(ex);
                    }
                    ACHelper.FrmProgressBar.Close();
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Stores the door and window openings on each interior wall only; exterior and shaft walls
        /// keep whatever OpeningsList they were created with.
        /// </summary>
        private void UpdateOpeningsInfoToInteriorWalls(List<ACWallInfo> pWallInfosList)
        {
            List<ACOpening> openingsList;
            foreach (ACWallInfo wallInfo in pWallInfosList)
            {
                if (wallInfo.WallType == WallType.Interior)
                {
                    openingsList = GetAllOpenings(wallInfo.Wall, ACApplication.Document);
                    wallInfo.OpeningsList = openingsList;
                }
            }
        }

        /// <summary>
        /// Returns the room separation lines on the given level elevation.
        /// </summary>
        private List<Curve> GetRoomSeparationLines(double levelElevation, double height)
        {
            List<Curve> curvesList = new List<Curve>();
            List<CurveElement> curveElements = ACHelper.GetAllModelCurveElements(ACApplication.Document);
            int index = 1;
            int count = curveElements.Count;
            // Progress is reset to the number of curve elements, so the bar restarts for this
            // step; the checkbox turns orange while running and green when done.
            ACHelper.ProgressDialogInfo.ShowProgress(count, "Läser vägglinjer...");
            ACHelper.FrmProgressBar.CheckBoxAnalyzeModelCurves.BackColor = Color.Orange;
            foreach (CurveElement ce in curveElements)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Läser vägglinjer " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return curvesList;
                }

                Level lev = Pelrazo.Classes.ACVersionHandler.GetLevel(ce);
                // Only curve elements whose category name is exactly "<Room Separation>" and whose
                // level elevation equals the plan level exactly (no tolerance) are turned into
                // lines at the given height.
                if (ce.Category.Name == "<Room Separation>" && lev.Elevation == levelElevation)
                {
                    Curve curve = ACWallLines.GetSeparatorLine(ce, height);
                    ACWallLines.IsCurveDoesNotExistAddToList(curvesList, curve);
                }
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxAnalyzeModelCurves.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxAnalyzeModelCurves.BackColor = Color.LightGreen;
            return curvesList;
        }
        /// <summary>
        /// Adds lines for each wall that spans the plan level, dispatching on wall type; the
        /// placement rules for each type and command live in the three Add*WallCurves methods.
        /// </summary>
        private void GetWallLines(List<Curve> pCurvesList, List<ACWallInfo> pWallInfosList, double levelElevation, double height, List<Room> pRoomsList)
        {
            int index = 1;
            int count = pWallInfosList.Count;
            ACHelper.ProgressDialogInfo.ShowProgress(count, "Läser vägglinjer...");
            ACHelper.FrmProgressBar.CheckBoxGetWallLines.BackColor = Color.Orange;
            foreach (ACWallInfo wallInfo in pWallInfosList)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Läser vägglinjer " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return;
                }

                Level currentWallLevel = Pelrazo.Classes.ACVersionHandler.GetLevel(wallInfo.Wall);
                double currentWallLevelElevation = currentWallLevel.Elevation;
                Parameter unconnectedHeightParam = wallInfo.Wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM);
                // Walls without an unconnected height parameter are skipped entirely, since their
                // top elevation cannot be derived here.
                if (unconnectedHeightParam != null)
                {
                    double unconnectedHeight = unconnectedHeightParam.AsDouble();
                    double currentWallTopLevelElevation = currentWallLevelElevation + unconnectedHeight;
                    // Both ends are inclusive: a wall based at 0 ft with unconnected height 10 ft
                    // is processed for a plan level at 0 ft and at 10 ft, but not at 10.5 ft.
                    if (levelElevation >= currentWallLevel.Elevation && levelElevation <= currentWallTopLevelElevation)
                    {
                        double wallHalfWidth = wallInfo.WallWidth / 2;
                        double distanceFromWallCenter = wallHalfWidth - kDistance_from_WallFace;
                        switch (wallInfo.WallType)
                        {
                            case WallType.Interior:
                                AddInteriorWallCurves(pCurvesList, wallInfo, height, wallHalfWidth, distanceFromWallCenter);
                                break;
                            case WallType.Exterior:
                                AddExteriorWallCurves(pCurvesList, wallInfo, height, wallHalfWidth);
                                break;
                            case WallType.Shaft:
                                AddShaftWallCurves(pCurvesList, wallInfo, height, wallHalfWidth, pRoomsList);
                                break;
                        }
                    }
                }
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxGetWallLines.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxGetWallLines.BackColor = Color.LightGreen;
        }

        /// <summary>
        /// Chooses interior wall lines by command: BRA uses centre, inset or face lines depending
        /// on width and department, BTA always the centre line, and every other command face lines
        /// or opening-aware lines.
        /// </summary>
        private void AddInteriorWallCurves(List<Curve> pCurvesList, ACWallInfo pWallInfo, double height, double wallHalfWidth, double distanceFromWallCenter)
        {
            if (ACHelper.CurrentCommand == Command.BRA)
            {
                // A wall narrower than the threshold whose adjacent rooms share one department
                // contributes only its centre line, so both rooms meet at the middle of the wall.
                if (pWallInfo.WallWidth < 0.9842519685039369 && pWallInfo.IsWallAdjacentRoomsDepartmentIsSame)
                {
                    AddWallCenterLine(pCurvesList, pWallInfo, height);
                    return;
                }
                else
                {
                    // A wall between different departments is bounded at its faces instead of 150
                    // mm inside them, so neither department's area takes in any of the wall.
                    if (!pWallInfo.IsWallAdjacentRoomsDepartmentIsSame)
                    {
                        distanceFromWallCenter = wallHalfWidth;
                    }
                    Curve leftSideCurve = ACWallLines.GetCurve(pWallInfo.Wall, distanceFromWallCenter, height, false);
                    ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, leftSideCurve);
                    Curve rightSideCurve = ACWallLines.GetCurve(pWallInfo.Wall, distanceFromWallCenter, height, true);
                    ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, rightSideCurve);
                    // For walls no longer than the configured minimum (compared in millimetres),
                    // two extra lines join the start points and the end points of the side curves,
                    // closing the ends of the strip between them.
                    if (distanceFromWallCenter != 0 && pWallInfo.WallLength.FeetToMillimeter() <= ACHelper.WallMinLengthReqdForExtraLengthLine)
                    {
                        Curve startLine = ACHelper.CreateNewLine(Pelrazo.Classes.ACVersionHandler.GetEndPoint(leftSideCurve, 0), Pelrazo.Classes.ACVersionHandler.GetEndPoint(rightSideCurve, 0));
                        ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, startLine);

                        Curve endLine = ACHelper.CreateNewLine(Pelrazo.Classes.ACVersionHandler.GetEndPoint(leftSideCurve, 1), Pelrazo.Classes.ACVersionHandler.GetEndPoint(rightSideCurve, 1));
                        ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, endLine);
                    }
                    return;
                }
            }
            else if (ACHelper.CurrentCommand == Command.BTA)
            {
                AddWallCenterLine(pCurvesList, pWallInfo, height);
            }
            else
            {
                // An opening counts when its width is at least OpeningWidthToConsiderForArea; one
                // such opening hands the whole wall to the opening-aware NTA routine instead of
                // plain face lines.
                bool isAnyOpeningWidthGreaterAndEqualTo50cm = false;
                var v = from o in pWallInfo.OpeningsList
                        where o.Width >= ACHelper.OpeningWidthToConsiderForArea
                        select o;
                if (v != null)
                    if (v.Any())
                        isAnyOpeningWidthGreaterAndEqualTo50cm = true;
                if (isAnyOpeningWidthGreaterAndEqualTo50cm)
                {
                    ACWallLines.AddCurvesForInteriorWallIfOpeningsExistForNTACommand(pCurvesList, pWallInfo, height);
                    return;
                }
                else
                {
                    distanceFromWallCenter = wallHalfWidth;
                    // A wall touching a single room (whose department flag is always set to true)
                    // gets its exact edge lines plus end width lines; any other wall gets its two
                    // face lines.
                    if (pWallInfo.RoomInfosList.Count == 1 && pWallInfo.IsWallAdjacentRoomsDepartmentIsSame)
                    {
                        List<Curve> exactWallEdgeLinesList = pWallInfo.GetExactWallEdgeLines(height);
                        foreach (Curve curve in exactWallEdgeLinesList)
                        {
                            Curve wallEdgeCurve = curve;
                            ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, wallEdgeCurve);
                        }
                        List<Curve> exactWallWidthLinesList = pWallInfo.GetExactWallWidthLinesAtEnds(height);
                        foreach (Curve curve in exactWallWidthLinesList)
                        {
                            Curve wallEdgeCurve = curve;
                            ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, wallEdgeCurve);
                        }
                    }
                    else
                    {
                        Curve leftSideCurve = ACWallLines.GetCurve(pWallInfo.Wall, distanceFromWallCenter, height, false);
                        ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, leftSideCurve);
                        Curve rightSideCurve = ACWallLines.GetCurve(pWallInfo.Wall, distanceFromWallCenter, height, true);
                        ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, rightSideCurve);
                    }
                    return;
                }
            }
        }

        /// <summary>
        /// The centre line is requested with zero offset from the wall's location curve at the
        /// given height.
        /// </summary>
        private void AddWallCenterLine(List<Curve> pCurvesList, ACWallInfo pWallInfo, double height)
        {
            Curve centerLine = ACWallLines.GetCurve(pWallInfo.Wall, 0, height, false);
            ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, centerLine);
        }
        private void AddExteriorWallCurves(List<Curve> pCurvesList, ACWallInfo pWallInfo, double height, double wallHalfWidth)
        {
            // The side flag is false only for BTA; BRA and any other command place the line on the
            // true side at the wall face.
            bool isExteriorSide = ACHelper.CurrentCommand == Command.BRA ? true : ACHelper.CurrentCommand == Command.BTA ? false : true;
            Curve curve = ACWallLines.GetCurve(pWallInfo.Wall, wallHalfWidth, height, isExteriorSide);
            ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, curve);
        }
        /// <summary>
        /// Shaft walls: BTA uses a single line on the wall axis; the other commands skip some thin
        /// short walls, then place face or offset lines depending on the command and whether the
        /// wall connects to the exterior.
        /// </summary>
        private void AddShaftWallCurves(List<Curve> pCurvesList, ACWallInfo pWallInfo, double height, double wallHalfWidth, List<Room> pRoomsList)
        {
            if (ACHelper.CurrentCommand == Command.BTA)
            {
                double distanceFromWallCenter = 0;
                Curve btaCurve = ACWallLines.GetCurve(pWallInfo.Wall, distanceFromWallCenter, height, true); //Don't think about min width/length being 3mm. No extra lines here.
                ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, btaCurve);
                return;
            }
            // A shaft wall thinner than 150 mm is dropped when it is itself shorter than the
            // length constant or when an adjacent shaft wall is short; thicker walls never take
            // this exit.
            if (pWallInfo.WallWidth < 150d.MillimeterToFeet())
            {
                if (pWallInfo.WallLength < 0.9842519685039369 || ACWallLines.IsAnyAdjacentShaftWallLengthLessThan300mm(pWallInfo))
                {
                    return;
                }
            }

            if (ACHelper.CurrentCommand == Command.NTA)
            {
                Curve curve = ACWallLines.GetCurve(pWallInfo.Wall, wallHalfWidth, height, false);
                ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, curve);
                // A wall exactly 150 mm thick gets only the first face line, because neither the
                // thin-wall exit above nor this strict comparison applies.
                if (pWallInfo.WallWidth > 150d.MillimeterToFeet())
                {
                    curve = ACWallLines.GetCurve(pWallInfo.Wall, wallHalfWidth, height, true);
                    ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, curve);
                }
            }
            else
            {
                // The zero passed here is forwarded unchanged to IsConnectedToExterior; a shaft
                // wall connected to the exterior gets one face line on the false side.
                if (ACWallLines.IsConnectedToExterior(pWallInfo, 0, pRoomsList))
                {
                    Curve curve = ACWallLines.GetCurve(pWallInfo.Wall, wallHalfWidth, height, false);
                    ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, curve);
                }
                else
                {
                    double offsetToLeftSide = 0;
                    // Thickness above 150 mm keeps a zero offset, so the line lies on the wall
                    // axis; otherwise the line moves out so it sits 150 mm from the false-side
                    // face, e.g. a 100 mm wall gives 150 − 50 = 100 mm from the centre.
                    bool isWallThicknessGreaterThan150mm = (2 * wallHalfWidth) > kDistance_from_WallFace;
                    if (!isWallThicknessGreaterThan150mm)
                    {
                        offsetToLeftSide = kDistance_from_WallFace - wallHalfWidth;
                    }
                    Curve curve = ACWallLines.GetCurve(pWallInfo.Wall, offsetToLeftSide, height, true);
                    ACWallLines.IsCurveDoesNotExistAddToList(pCurvesList, curve);
                }
            }
        }

        /// <summary>
        /// BTA adds no column lines but still marks the step done so the progress form shows every
        /// step complete.
        /// </summary>
        private void GetFamilyInstanceColumnLines(List<Curve> pCurvesList, List<ACWallInfo> pWallInfosList, double levelElevation, double height, List<Room> pRoomsList)
        {
            if (ACHelper.CurrentCommand == Command.BTA)
            {
                ACHelper.FrmProgressBar.CheckBoxGetColumnsInfo.Checked = true;
                ACHelper.FrmProgressBar.CheckBoxGetColumnsInfo.BackColor = Color.LightGreen;
                return;
            }

            List<FamilyInstance> pFamilyInstancesList = ACHelper.GetAllFamilyInstanceColumns(ACApplication.Document);
            int index = 1;
            int count = pFamilyInstancesList.Count;
            ACHelper.ProgressDialogInfo.ShowProgress(count, "Analyserar pelare...");
            ACHelper.FrmProgressBar.CheckBoxGetColumnsInfo.BackColor = Color.Orange;
            foreach (FamilyInstance fi in pFamilyInstancesList)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Analyserar pelare " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return;
                }

                Level currentLevel = Pelrazo.Classes.ACVersionHandler.GetLevel(fi);
                // A column is processed only when its category name contains "Column", it has a
                // level, that level is at or below the plan level, and its bounding box top is
                // above the plan level.
                if (fi.Category.Name.Contains("Column") && currentLevel != null && levelElevation >= currentLevel.Elevation)
                {
                    // The bounding box is taken in model coordinates (no view), so its Z maximum
                    // is the column's top and its X extent serves as a circular column's diameter.
                    BoundingBoxXYZ bb = fi.get_BoundingBox(null);
                    XYZ max = bb.Max;
                    XYZ min = bb.Min;

                    double columnTop = max.Z; //Column top elevation.
                    if (levelElevation < columnTop)
                    {
                        double columnWidth = 0;
                        bool isColumnWidthLessThan300mm = false;
                        List<ACCurve> columnCurveList = null;
                        // The extrusion base edges come back through the out parameter in both
                        // cases; the circular path uses the bounding box instead, the rectangular
                        // path uses those edges.
                        bool isCircular = IsColumnCircularAndGetCurves(fi, height, out columnCurveList);
                        if (isCircular)
                        {
                            columnWidth = max.X - min.X;
                            isColumnWidthLessThan300mm = columnWidth <= 0.9842520013123358;
                            GetFamilyInstanceColumnLinesForCircular(pCurvesList, pWallInfosList, fi, height, columnWidth, min, max, isColumnWidthLessThan300mm);
                        }
                        else
                        {
                            // For a rectangular column the shortest base edge decides the size
                            // class, so a 200 × 600 column is judged by its 200 side.
                            columnWidth = GetColumnMinOfWidthOrLength(columnCurveList);
                            isColumnWidthLessThan300mm = columnWidth <= 0.9842520013123358;
                            GetFamilyInstanceColumnLinesForRectangular(pCurvesList, pWallInfosList, fi, height, columnWidth, isColumnWidthLessThan300mm, columnCurveList);
                        }
                    }
                }
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxGetColumnsInfo.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxGetColumnsInfo.BackColor = Color.LightGreen;
        }

        /// <summary>
        /// Decides which rectangular column edges become area lines: all edges beside an exterior
        /// wall, edges or inset edges for a free-standing column, and one far edge plus two
        /// connecting lines for a column against any other wall type.
        /// </summary>
        private void GetFamilyInstanceColumnLinesForRectangular(List<Curve> pCurvesList, List<ACWallInfo> pWallInfosList, FamilyInstance pFamilyInstance, double height, double columnMinOfWidthOrHeight, bool isColumnWidthOrHeightLessThan300, List<ACCurve> pACCurvesListOfColumnsOnEdges)
        {
            XYZ columnLocation = (pFamilyInstance.Location as LocationPoint).Point;
            columnLocation = columnLocation.UpdateZGetPoint(height);

            // Edges lengthened by 50 mm at each end are used only for the wall-contact test, so a
            // column just touching a wall at a corner still overlaps that wall's face line.
            List<ACCurve> columnCurvesForCheckingConnectedWallType = GetRectangularColumnCurvesOnEdgesWithExtraLength(pACCurvesListOfColumnsOnEdges);

            ACWallTypeAndCurve wallTypeAndCurve = GetConnectedWallTypeAndCurve(pWallInfosList, columnCurvesForCheckingConnectedWallType, height);

            Curve connectedWallCurve = wallTypeAndCurve.Curve;

            //Column boundary will be considered if column is connected to exterior wall.
            if (wallTypeAndCurve.WallType == WallType.Exterior)
            {
                // Edges are added with List.Add directly, not through IsCurveDoesNotExistAddToList
                // as wall lines are.
                foreach (ACCurve acCurve in pACCurvesListOfColumnsOnEdges)   //adding all four line of columns to area.
                {
                    ACCurve curve = acCurve;
                    pCurvesList.Add(curve.Curve);
                }
            }
            else if (wallTypeAndCurve.WallType == WallType.None)
            {
                List<ACCurve> columnInteriorCurves;
                // A free-standing column keeps its real edges when it is small or the command is
                // NTA; otherwise the lines are moved 150 mm inside the column.
                if (isColumnWidthOrHeightLessThan300 || ACHelper.CurrentCommand == Command.NTA)
                {
                    columnInteriorCurves = pACCurvesListOfColumnsOnEdges; //Just consider the edge of column as interior curve if column width and height is less than 300.
                }
                else
                {
                    columnInteriorCurves = GetRectangularColumnCurvesInsideColumn(pACCurvesListOfColumnsOnEdges);
                }
                foreach (ACCurve acCurve in columnInteriorCurves)   //adding all four line of columns to area.
                {
                    ACCurve curve = acCurve;
                    pCurvesList.Add(curve.Curve);
                }
            }
            else //Column is connected to Interior wall.
            {
                // The factor scales the gap vector between the two chosen edges, not a length in
                // feet; it stays zero only for a large column against an interior wall between
                // different departments.
                double extendLengthByFactorOf = 0;
                List<ACCurve> columnInteriorCurves;
                if (isColumnWidthOrHeightLessThan300)
                {
                    extendLengthByFactorOf = 0.6151574803149605;
                    columnInteriorCurves = pACCurvesListOfColumnsOnEdges;
                }
                else
                {
                    if (wallTypeAndCurve.WallType == WallType.Interior)
                    {
                        if (wallTypeAndCurve.IsWallAdjacentRoomsDepartmentIsSame)
                        {
                            extendLengthByFactorOf = 0.9842519685039369;
                            columnInteriorCurves = GetRectangularColumnCurvesInsideColumn(pACCurvesListOfColumnsOnEdges);
                        }
                        else
                        {
                            columnInteriorCurves = pACCurvesListOfColumnsOnEdges;
                        }
                    }
                    else
                    {
                        extendLengthByFactorOf = 0.9842519685039369;
                        columnInteriorCurves = GetRectangularColumnCurvesInsideColumn(pACCurvesListOfColumnsOnEdges);
                    }
                }

                // Averages the wall face line's distance to each edge's two endpoints to find the
                // edge nearest to the wall and the one farthest from it.
                ACCurve farthestCurve = null;
                ACCurve nearestCurve = null;
                double farthestDistance = 0;
                double nearestDistance = double.MaxValue;
                foreach (ACCurve acCurve in columnInteriorCurves)
                {
                    ACCurve currentColumnCurve = acCurve;
                    double distance1 = connectedWallCurve.Distance(currentColumnCurve.StartPoint);
                    double distance2 = connectedWallCurve.Distance(currentColumnCurve.EndPoint);
                    double averageDistance = (distance1 + distance2) / 2;
                    if (averageDistance > farthestDistance)
                    {
                        farthestDistance = averageDistance;
                        farthestCurve = currentColumnCurve;
                    }
                    if (averageDistance < nearestDistance)
                    {
                        nearestDistance = averageDistance;
                        nearestCurve = currentColumnCurve;
                    }
                }
                // Adds the far edge and two lines from its ends toward the near edge;
                // nearest.EndPoint is paired with farthest.StartPoint because opposite edges of a
                // closed rectangular loop run in opposite directions.
                if (farthestCurve != null && nearestCurve != null)
                {
                    pCurvesList.Add(farthestCurve.Curve);
                    XYZ endPoint = nearestCurve.EndPoint;
                    XYZ startPoint = farthestCurve.StartPoint;

                    // The line starts at endPoint + (endPoint − startPoint) × factor, so it
                    // overshoots the near edge by that fraction of the gap: a 2 ft gap with factor
                    // 0.5 reaches 1 ft past the near edge.
                    XYZ lineVector = (endPoint - startPoint) * extendLengthByFactorOf;
                    Curve lineForStartingPoint = ACWallLines.GetLineFromPoints(endPoint + lineVector, startPoint, height);

                    XYZ endPoint1 = nearestCurve.StartPoint;
                    XYZ startPoint1 = farthestCurve.EndPoint;

                    XYZ lineVector1 = (endPoint1 - startPoint1) * extendLengthByFactorOf;
                    Curve lineForEndPoint = ACWallLines.GetLineFromPoints(endPoint1 + lineVector1, startPoint1, height);
                    pCurvesList.Add(lineForStartingPoint);
                    pCurvesList.Add(lineForEndPoint);
                }
            }
        }
        /// <summary>
        /// Circular columns keep their edge arcs by default; the arcs are replaced by arcs 150 mm
        /// inside only for a large column that is free-standing under BRA or BTA, or that touches a
        /// wall that is neither exterior nor interior.
        /// </summary>
        private void GetFamilyInstanceColumnLinesForCircular(List<Curve> pCurvesList, List<ACWallInfo> pWallInfosList, FamilyInstance pFamilyInstance, double height, double columnWidth, XYZ min, XYZ max, bool isColumnWidthLessThan300)
        {
            XYZ columnLocation = (pFamilyInstance.Location as LocationPoint).Point;
            columnLocation = columnLocation.UpdateZGetPoint(height);
            // The bounding box X extent serves as the diameter, so half of it is the arc radius
            // around the column location raised to the line height.
            List<ACCurve> columnCurveForCheckingConnectedWallType = GetCircularColumnCurveOnEdge(columnLocation, columnWidth/2, height);

            ACWallTypeAndCurve wallTypeAndCurve = GetConnectedWallTypeAndCurve(pWallInfosList, columnCurveForCheckingConnectedWallType, height);
            Curve connectedWallCurve = wallTypeAndCurve.Curve;

            //Column boundary will be considered if column is connected to exterior wall.
            if (wallTypeAndCurve.WallType == WallType.Exterior)
            {
                //no need to do anything as we will add column anyway after this if-else block.
            }
            else if (wallTypeAndCurve.WallType == WallType.None)
            {
                // This is the only branch where the command matters: NTA keeps the edge arcs even
                // for a large free-standing column.
                if (!(isColumnWidthLessThan300 || ACHelper.CurrentCommand == Command.NTA))
                {
                    columnCurveForCheckingConnectedWallType = GetCircularColumnCurveInside(columnLocation, columnWidth / 2, height);
                }
            }
            else
            {
                if (!isColumnWidthLessThan300)
                {
                    if (wallTypeAndCurve.WallType != WallType.Interior)
                    {
                        columnCurveForCheckingConnectedWallType = GetCircularColumnCurveInside(columnLocation, columnWidth / 2, height);
                    }
                }
            }

            // When the inset radius is not positive GetCircularColumnCurveInside returns an empty
            // list, so such a column contributes no lines at all.
            foreach (ACCurve acCurve in columnCurveForCheckingConnectedWallType)
            {
                ACCurve curve = acCurve;
                pCurvesList.Add(curve.Curve);
            }
        }

        /// <summary>
        /// Draws every collected curve as an area boundary line in the plan; a cancel stops partway
        /// and leaves the rest undrawn.
        /// </summary>
        private void AddCurveElementsToModel(List<Curve> pCurvesList, ViewPlan pAreaPlan, SketchPlane pSketchPlane)
        {
            int index = 1;
            int count = pCurvesList.Count;
            ACHelper.ProgressDialogInfo.ShowProgress(count, "Skapar arealinjer...");
            ACHelper.FrmProgressBar.CheckBoxAddCurvesToModel.BackColor = Color.Orange;
            foreach (Curve curve in pCurvesList)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Skapar arealinjer " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return;
                }

                DrawCurve(curve, pAreaPlan, pSketchPlane);
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxAddCurvesToModel.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxAddCurvesToModel.BackColor = Color.LightGreen;
        }

        private List<ACCurve> GetCircularColumnCurveOnEdge(XYZ pCenterPoint, double radius, double height)
        {
            List<ACCurve> curves = new List<ACCurve>();
            curves.AddRange(ACWallLines.GetCircleArcs(pCenterPoint, radius, height));
            return curves;
        }

        private List<ACCurve> GetCircularColumnCurveInside(XYZ pCenterPoint, double radius, double height)
        {
            List<ACCurve> curves = new List<ACCurve>();
            // Returns no arcs when the radius is 150 mm or less, e.g. a radius of 0.4 ft is below
            // the 0.492 ft offset and yields an empty list.
            if (radius - kDistance_from_WallFace > 0)
            {
                curves.AddRange(ACWallLines.GetCircleArcs(pCenterPoint, radius - kDistance_from_WallFace, height));
            }
            return curves;
        }
        /// <summary>
        /// Builds the four sides of the XY rectangle given by min and max, starting at the (min X,
        /// max Y) corner and going round through (max X, max Y), (max X, min Y) and (min X, min Y).
        /// </summary>
        private List<Curve> GetColumnCurvesOnEdges(XYZ min, XYZ max, double height)
        {
            List<Curve> columnCurvesForCheckingConnectedWallType = new List<Curve>();
            XYZ MinX_MaxY = new XYZ(min.X, max.Y, 0);
            XYZ MaxX_MaxY = new XYZ(max.X, max.Y, 0);
            XYZ MaxX_MinY = new XYZ(max.X, min.Y, 0);
            XYZ MinX_MinY = new XYZ(min.X, min.Y, 0);

            columnCurvesForCheckingConnectedWallType.Add(ACWallLines.GetLineFromPoints(MinX_MaxY, MaxX_MaxY, height));
            columnCurvesForCheckingConnectedWallType.Add(ACWallLines.GetLineFromPoints(MaxX_MaxY, MaxX_MinY, height));
            columnCurvesForCheckingConnectedWallType.Add(ACWallLines.GetLineFromPoints(MaxX_MinY, MinX_MinY, height));
            columnCurvesForCheckingConnectedWallType.Add(ACWallLines.GetLineFromPoints(MinX_MinY, MinX_MaxY, height));
            return columnCurvesForCheckingConnectedWallType;
        }

        /// <summary>
        /// Returns double.MaxValue for an empty list, which is above the size threshold, so a
        /// column without edges is never classed as small.
        /// </summary>
        private double GetColumnMinOfWidthOrLength(List<ACCurve> pACCurvesListOfColumn)
        {
            double min = double.MaxValue;
            foreach (ACCurve curve in pACCurvesListOfColumn)
            {
                min = Math.Min(min, curve.Curve.Length);
            }
            return min;
        }

        /// <summary>
        /// Each edge is passed through GetCurveByChangingLengthOnBothSidesOfLine with 50 mm and the
        /// flag true; the original list is left unchanged.
        /// </summary>
        private List<ACCurve> GetRectangularColumnCurvesOnEdgesWithExtraLength(List<ACCurve> pACCurvesListOfColumn)
        {
            List<ACCurve> pACCurvesListOfColumnOnEdges = new List<ACCurve>();
            double extendLengthByFactorOf = 0.16404199475065617; //50 mm
            foreach (ACCurve acCurve in pACCurvesListOfColumn)
            {
                ACCurve curve = acCurve.GetCurveByChangingLengthOnBothSidesOfLine(extendLengthByFactorOf, true);
                pACCurvesListOfColumnOnEdges.Add(curve);
            }
            return pACCurvesListOfColumnOnEdges;
        }

        private List<ACCurve> GetRectangularColumnCurvesInsideColumn(List<ACCurve> pACCurvesListOfColumn)
        {
            List<ACCurve> pACCurvesListOfColumnInteriorLines = new List<ACCurve>();
            // Fewer than four edges cannot form a rectangle, so no inset lines are produced and
            // the column adds nothing on this path.
            if (pACCurvesListOfColumn.Count < 4)
            {
                return pACCurvesListOfColumnInteriorLines;
            }
            XYZ centroid = GetColumnCentroid(pACCurvesListOfColumn);
            foreach (ACCurve acColumnEdgeCurve in pACCurvesListOfColumn)
            {
                // Each edge is offset 150 mm to both sides, and the copy whose midpoint lies
                // nearer the centroid is kept as the inside line; its length is then changed at
                // both ends by 150 mm with the flag false.
                ACCurve acOffset1Curve = acColumnEdgeCurve.GetOffsetCurveOfLine(kDistance_from_WallFace, true);
                ACCurve acOffset2Curve = acColumnEdgeCurve.GetOffsetCurveOfLine(kDistance_from_WallFace, false);

                double distanceToCentroidOfOffset1Curve = acOffset1Curve.MidPointOfLine.DistanceXYto(centroid);
                double distanceToCentroidOfOffset2Curve = acOffset2Curve.MidPointOfLine.DistanceXYto(centroid);

                ACCurve acInteriorFaceCurve = distanceToCentroidOfOffset1Curve < distanceToCentroidOfOffset2Curve ? acOffset1Curve : acOffset2Curve;
                acInteriorFaceCurve = acInteriorFaceCurve.GetCurveByChangingLengthOnBothSidesOfLine(kDistance_from_WallFace, false);
                pACCurvesListOfColumnInteriorLines.Add(acInteriorFaceCurve);
            }
            return pACCurvesListOfColumnInteriorLines;
        }

        /// <summary>
        /// Estimates the centre as the midpoint of a diagonal: the first edge's start is one
        /// corner, and the point farthest from it in XY among the other edges' endpoints is the
        /// opposite corner.
        /// </summary>
        private XYZ GetColumnCentroid(List<ACCurve> pACCurvesListOfColumn)
        {
            XYZ ColumnCentroid = new XYZ();

            bool isStartApexPointFound = true;

            XYZ startApexPoint = XYZ.Zero;
            XYZ endApexPoint = XYZ.Zero;

            double apexPointsMaxDistanceCovered = 0;
            // For a 2 × 1 rectangle starting at (0,0), the farthest corner found is (2,1) and the
            // centroid is (1,0.5); the first edge's own end point is never a candidate.
            foreach (ACCurve acCurve in pACCurvesListOfColumn)
            {
                if (isStartApexPointFound)
                {
                    startApexPoint = acCurve.StartPoint;
                    isStartApexPointFound = false;
                }
                else
                {
                    var distanceToStartPoint = startApexPoint.DistanceXYto(acCurve.StartPoint);
                    var distanceToEndPoint = startApexPoint.DistanceXYto(acCurve.EndPoint);

                    if (apexPointsMaxDistanceCovered < distanceToStartPoint)
                    {
                        apexPointsMaxDistanceCovered = distanceToStartPoint;
                        endApexPoint = acCurve.StartPoint;
                    }
                    if (apexPointsMaxDistanceCovered < distanceToEndPoint)
                    {
                        apexPointsMaxDistanceCovered = distanceToEndPoint;
                        endApexPoint = acCurve.EndPoint;
                    }
                }
            }
            ColumnCentroid = startApexPoint.MidPointTo(endApexPoint);
            return ColumnCentroid;
        }

        /// <summary>
        /// Returns the first wall, in list order, one of whose two face lines overlaps any column
        /// curve, along with that face line and its department flag; the returned curve is what
        /// column lines are measured from.
        /// </summary>
        private ACWallTypeAndCurve GetConnectedWallTypeAndCurve(List<ACWallInfo> pWallInfosList, List<ACCurve> pACColumnCurvesList, double height)
        {
            ACWallTypeAndCurve wallTypeAndCurve = new ACWallTypeAndCurve();

            foreach (ACWallInfo acWallInfo in pWallInfosList)
            {
                // Both faces are built at half the wall width from its axis, so a column touching
                // either face is detected.
                Curve curve = ACWallLines.GetCurve(acWallInfo.Wall, acWallInfo.WallWidth / 2, height, false);
                Curve flippedCurve = ACWallLines.GetCurve(acWallInfo.Wall, acWallInfo.WallWidth / 2, height, true);
                foreach (ACCurve acCurve in pACColumnCurvesList)
                {
                    // Curve.Intersect reports Overlap when the two curves share points, which is
                    // the contact condition for both faces.
                    SetComparisonResult comparisonResult = curve.Intersect(acCurve.Curve);
                    if (comparisonResult == SetComparisonResult.Overlap)
                    {
                        wallTypeAndCurve.Wall = acWallInfo.Wall;
                        wallTypeAndCurve.WallType = acWallInfo.WallType;
                        wallTypeAndCurve.Curve = curve;
                        wallTypeAndCurve.IsWallAdjacentRoomsDepartmentIsSame = acWallInfo.IsWallAdjacentRoomsDepartmentIsSame;
                        return wallTypeAndCurve;
                    }
                    SetComparisonResult flippedResult = flippedCurve.Intersect(acCurve.Curve);
                    if (flippedResult == SetComparisonResult.Overlap)
                    {
                        wallTypeAndCurve.Wall = acWallInfo.Wall;
                        wallTypeAndCurve.WallType = acWallInfo.WallType;
                        wallTypeAndCurve.Curve = flippedCurve;
                        wallTypeAndCurve.IsWallAdjacentRoomsDepartmentIsSame = acWallInfo.IsWallAdjacentRoomsDepartmentIsSame;
                        return wallTypeAndCurve;
                    }
                }
            }
            // When no wall touches the column, the new unfilled instance is returned and Curve
            // stays unset.
            return wallTypeAndCurve;
        }

        /// <summary>
        /// Creates an area boundary line for the curve in the view plan and stores the area type in it.
        /// </summary>
        private ModelCurve DrawCurve(Curve pCurve, ViewPlan pViewPlan, SketchPlane pSketchPlane)
        {
            // A null curve draws nothing and returns null.
            if (pCurve == null)
            {
                return null;
            }
            ModelCurve curve = null;
            if (pCurve is Line)
            {
                curve = ACApplication.Document.Create.NewAreaBoundaryLine(pSketchPlane, pCurve, pViewPlan);
            }
            else
            {
                curve = ACApplication.Document.Create.NewAreaBoundaryLine(pSketchPlane, pCurve, pViewPlan);
            }
            // Each new line carries the current command's area type and the view name as stored
            // data, so generated lines can be told apart per analysis type and view.
            string areaTypeString = ACHelper.GetAreaTypeString(ACHelper.CurrentCommand);
            NameValueCollection nameValueCollection = new NameValueCollection();
            nameValueCollection.Add(ACHelper.kAreaType, areaTypeString);
            nameValueCollection.Add(ACHelper.kViewPlan, pViewPlan.Name);
            ACHelper.StoreDataInElement(curve, nameValueCollection);
            return curve;
        }

        /// <summary>
        /// Walks every room once and builds one ACWallInfo per distinct bounding wall; a wall
        /// shared by two rooms ends up with both rooms in its RoomInfosList.
        /// </summary>
        private List<ACWallInfo> GetWallInfos(List<Room> pRoomsList, double levelElevation)
        {
            List<ACWallInfo> wallInfosList = new List<ACWallInfo>();
            List<ElementId> wallIdsUniqueList = new List<ElementId>();
            int index = 1;
            int count = pRoomsList.Count;
            ACHelper.ProgressDialogInfo.ShowProgress(count, "Bearbetar rumsobjekt...");
            ACHelper.FrmProgressBar.CheckBoxProcessRooms.BackColor = Color.Orange;
            foreach (Room room in pRoomsList)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Bearbetar rumsobjekt " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return wallInfosList;
                }

                ACRoomInfo roomInfo = new ACRoomInfo(room);
                AddRoomWallsInfos(wallInfosList, wallIdsUniqueList, roomInfo, levelElevation);
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxProcessRooms.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxProcessRooms.BackColor = Color.LightGreen;
            return wallInfosList;
        }

        private void AddRoomWallsInfos(List<ACWallInfo> pWallInfosList, List<ElementId> pWallIdsUniqueList, ACRoomInfo pRoomInfo, double levelElevation)
        {
            SpatialElementBoundaryOptions opt = new SpatialElementBoundaryOptions();
            // Boundary segments are taken at the finish face of the room's bounding elements.
            opt.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

            IList<IList<BoundarySegment>> segments = pRoomInfo.Room.GetBoundarySegments(opt);

            foreach (IList<BoundarySegment> iloop in segments)
            {
                foreach (BoundarySegment bs in iloop)
                {
                    Element element = bs.Element;
                    if (element is Wall)
                    {
                        Wall pWall = element as Wall;
                        Level currentWallLevel = Pelrazo.Classes.ACVersionHandler.GetLevel(pWall);
                        // Only walls whose own level elevation equals the plan level exactly are
                        // recorded; walls hosted on other levels are ignored even if they bound
                        // the room.
                        if (currentWallLevel.Elevation == levelElevation)
                        {
                            // pWallIdsUniqueList mirrors the ids in pWallInfosList, so First
                            // cannot fail here; a room bounding the same wall through several
                            // segments is still added only once.
                            if (pWallIdsUniqueList.Contains(pWall.Id))
                            {
                                ACWallInfo prevRoomWallInfo = pWallInfosList.First(w => w.Wall.Id == pWall.Id);
                                List<ElementId> roomIdsList = prevRoomWallInfo.RoomInfosList.Select(r => r.Room.Id).ToList();
                                if (!roomIdsList.Contains(pRoomInfo.Room.Id))
                                {
                                    prevRoomWallInfo.RoomInfosList.Add(pRoomInfo);
                                }
                            }
                            else
                            {
                                ACWallInfo currentWallInfo = new ACWallInfo(pWall);
                                pWallInfosList.Add(currentWallInfo);
                                currentWallInfo.RoomInfosList.Add(pRoomInfo);
                                pWallIdsUniqueList.Add(pWall.Id);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the department flag and the shaft flag of every wall from its adjacent rooms; every
        /// wall here has at least one room, because a wall info is created together with its first
        /// room.
        /// </summary>
        private void UpdateWallAdjacentRoomDepartmentInfo(List<ACWallInfo> pWallInfosList)
        {
            ACHelper.ProgressDialogInfo.ShowProgress(pWallInfosList.Count, "Kontrollerar hyresgästavskiljande väggar...");
            ACHelper.FrmProgressBar.CheckBoxUpdateWallAdjacentRoom.BackColor = Color.Orange;
            int index = 1;
            int count = pWallInfosList.Count;
            foreach (ACWallInfo acWallInfo in pWallInfosList)
            {
                ACHelper.ProgressDialogInfo.LblProgressInfo.Text = "Analyserar väggar " + index.ToString() + " av " + count.ToString();
                ACHelper.ProgressDialogInfo.IncreaseProgress();
                if (ACHelper.IsCancelledOperation)
                {
                    return;
                }

                List<ACRoomInfo> roomInfosList = acWallInfo.RoomInfosList;
                // A wall with one room counts as same-department; with rooms of departments A, A
                // and B the loop stops at B and sets false.
                if (roomInfosList.Count == 1)
                {
                    acWallInfo.IsWallAdjacentRoomsDepartmentIsSame = true;
                }
                else if (roomInfosList.Count >= 2)
                {
                    string departmentString = roomInfosList[0].Department;
                    bool isWallAdjacentRoomsDepartmentIsSame = true;
                    foreach (ACRoomInfo roomInfo in roomInfosList)
                    {
                        if (roomInfo.Department != departmentString)
                        {
                            isWallAdjacentRoomsDepartmentIsSame = false;
                            break;
                        }
                    }
                    acWallInfo.IsWallAdjacentRoomsDepartmentIsSame = isWallAdjacentRoomsDepartmentIsSame;
                }
                // A wall is marked as a shaft wall when any adjacent room is a shaft room.
                foreach (var item in roomInfosList)
                {
                    if (item.IsShaftRoom)
                    {
                        acWallInfo.IsShaftRoomWall = true;
                        break;
                    }
                }
                index++;
            }
            ACHelper.FrmProgressBar.CheckBoxUpdateWallAdjacentRoom.Checked = true;
            ACHelper.FrmProgressBar.CheckBoxUpdateWallAdjacentRoom.BackColor = Color.LightGreen;
        }

        /// <summary>
        /// Collects door and window openings of a wall with a footprint rectangle each; returns an
        /// empty list when the wall has no location curve or its dependent elements cannot be
        /// found.
        /// </summary>
        public static List<ACOpening> GetAllOpenings(Wall pWall, Document pDocument)
        {
            List<ACOpening> openingsList = new List<ACOpening>();
            ICollection<ElementId> wallChildrensIds = GetWallChildren(pWall, pDocument);
            if (wallChildrensIds != null)
            {
                LocationCurve lc = pWall.Location as LocationCurve;
                if (lc != null)
                {
                    Curve c = lc.Curve;

                    XYZ startPoint = Pelrazo.Classes.ACVersionHandler.GetEndPoint(c, 0);
                    XYZ endPoint = Pelrazo.Classes.ACVersionHandler.GetEndPoint(c, 1);

                    // The wall direction is taken from its start point to its end point; openings
                    // reuse this angle to lay out their footprint along the wall.
                    double wallAngle = startPoint.AngleInRadiansTo(endPoint);
                    double wallDepth = pWall.Width;

                    foreach (var wallChildId in wallChildrensIds)
                    {
                        Element wallChildElement = pDocument.GetElement(wallChildId);
                        if (wallChildElement is FamilyInstance)
                        {
                            FamilyInstance familyInstance = wallChildElement as FamilyInstance;
                            string categoryName = familyInstance.Category.Name;
                            // Only the dependent elements whose category name is exactly "Doors"
                            // or "Windows" become openings; the wall itself is among the returned
                            // ids but is not a family instance.
                            if (categoryName == "Doors" || categoryName == "Windows")
                            {
                                ACOpening opening = GetOpeningDimensions(familyInstance, wallAngle, wallDepth);
                                opening.IsDoor = categoryName == "Doors";
                                openingsList.Add(opening);
                            }
                        }
                    }
                }
            }
            return openingsList;
        }

        /// <summary>
        /// Finds the ids of elements dependent on the wall by deleting it inside a temporary
        /// transaction; the ids Revit reports as deleted include the wall's hosted elements.
        /// </summary>
        public static ICollection<ElementId> GetWallChildren(Wall pWall, Document pDocument)
        {
            ICollection<ElementId> deletedElementIds = null;
            using (Transaction transaction = new Transaction(pDocument, "Delete wall and abort"))
            {
                transaction.Start();
                try
                {
                    // A failed deletion leaves the result null, which GetAllOpenings treats as no
                    // openings.
                    deletedElementIds = pDocument.Delete(pWall.Id);
                }
                catch
                {
                }
                // Disposing without Commit rolls the deletion back, so the wall and its openings
                // stay in the model; this requires that no other transaction be open at this
                // point.
                transaction.Dispose();
            }
            return deletedElementIds;
        }

        /// <summary>
        /// Builds an opening's footprint as a rectangle of opening width along the wall by wall
        /// depth across it, centred on the opening's location point.
        /// </summary>
        public static ACOpening GetOpeningDimensions(FamilyInstance pFamilyInstance, double wallAngle, double wallDepth)
        {
            // The bounding box is taken in the active view, and only its Z extent is used, as the
            // opening height.
            BoundingBoxXYZ boundingBox = pFamilyInstance.get_BoundingBox(ACApplication.Document.ActiveView);
            XYZ minimum = boundingBox.Min;
            XYZ maximum = boundingBox.Max;
            LocationPoint locationPoint = pFamilyInstance.Location as LocationPoint;

            ACOpening opening = new ACOpening();//Insert height is not visible for doors.
            opening.ElementId = pFamilyInstance.Id;
            opening.Origin = locationPoint.Point;
            opening.Angle = wallAngle;
            opening.Height = maximum.DistanceZto(minimum);
            opening.Width = GetOpeningWidth(pFamilyInstance);

            // Bottom-left is reached by stepping back half the width along the wall angle and then
            // half the wall depth to the angle − π/2 side; bottom-right is a full width further
            // along the wall.
            opening.BottomLeftPoint = opening.Origin.PolarPointXY(wallAngle, -(opening.Width / 2));
            opening.BottomLeftPoint = opening.BottomLeftPoint.PolarPointXY(wallAngle - (Math.PI / 2), wallDepth / 2);
            opening.BottomRightPoint = opening.BottomLeftPoint.PolarPointXY(wallAngle, opening.Width);
            // The top corners sit a full wall depth from the bottom ones on the angle + π/2 side,
            // so the rectangle spans the wall's thickness.
            opening.TopLeftPoint = opening.BottomLeftPoint.PolarPointXY(wallAngle + (Math.PI / 2), wallDepth);
            opening.TopRightPoint = opening.BottomRightPoint.PolarPointXY(wallAngle + (Math.PI / 2), wallDepth);
            return opening;
        }

        /// <summary>
        /// Measures an opening's width as the longest edge of the extrusion base of any solid whose
        /// base has exactly four edges; returns 0 when no solid qualifies.
        /// </summary>
        private static double GetOpeningWidth(Element pElement)
        {
            double largestEdgeOfFace = 0;
            Autodesk.Revit.DB.Options geometryOptions = new Autodesk.Revit.DB.Options();
            GeometryElement geometryElement = pElement.get_Geometry(geometryOptions);
            if (geometryElement != null)
            {
                if (pElement is Autodesk.Revit.DB.FamilyInstance)
                {
                    LocationPoint locationPoint = pElement.Location as LocationPoint;
                    geometryElement = Pelrazo.Classes.ACVersionHandler.GetTransformedGeometry(locationPoint, geometryElement);
                }
                // Create a plane to act as our coordinate system when we analyze the extrusion.
                Plane plane = new Plane(XYZ.BasisX, XYZ.BasisY, XYZ.Zero);
                foreach (GeometryObject geometryObject in geometryElement)
                {
                    Solid solid = geometryObject as Solid;
                    // Solids that cannot be analysed as a vertical extrusion raise
                    // InvalidOperationException and are skipped; a base of 0.9 × 0.2 ft yields
                    // 0.9, and the largest value across solids is kept.
                    if (solid != null && solid.Faces.Size > 0)
                    {
                        ExtrusionAnalyzer extrusionAnalyzer;
                        try
                        {
                            extrusionAnalyzer = ExtrusionAnalyzer.Create(solid, plane, XYZ.BasisZ);
                            Face extrusionBase = extrusionAnalyzer.GetExtrusionBase();
                            List<double> listOfWallSideLengths = new List<double>();
                            foreach (EdgeArray curvesArray in extrusionBase.EdgeLoops)
                            {
                                foreach (Edge edge in curvesArray)
                                {
                                    Curve curve = edge.AsCurveFollowingFace(extrusionBase);
                                    listOfWallSideLengths.Add(curve.Length);
                                }
                            }

                            if (listOfWallSideLengths.Count == 4)
                            {
                                largestEdgeOfFace = Math.Max(listOfWallSideLengths.Max(), largestEdgeOfFace);
                            }
                        }
                        catch (Autodesk.Revit.Exceptions.InvalidOperationException)
                        {
                            solid = null;
                        }
                    }
                }
            }
            return largestEdgeOfFace;
        }

        /// <summary>
        /// Returns the extrusion base edges of all solids of the element, converted to ACCurve at
        /// the given height, and reports the element circular when any edge is an arc.
        /// </summary>
        private bool IsColumnCircularAndGetCurves(Element pElement, double height, out List<ACCurve> pACCurvesListOfColumn)
        {
            bool isCircular = false;
            pACCurvesListOfColumn = new List<ACCurve>();
            List<Solid> solidsList = new List<Solid>();
            List<GeometryInstance> geometryInstancesList = new List<GeometryInstance>();
            Transform transform = null;
            Plane plane = new Plane(XYZ.BasisX, XYZ.BasisY, XYZ.Zero);
            Autodesk.Revit.DB.Options geometryOptions = new Autodesk.Revit.DB.Options();
            if (pElement != null)
            {
                GeometryElement geometryElement = pElement.get_Geometry(geometryOptions);
                if (geometryElement != null)
                {
                    foreach (GeometryObject geometryObject in geometryElement)
                    {
                        if (geometryObject is Solid)
                        {
                            Solid solid = geometryObject as Solid;
                            solidsList.Add(solid);
                        }
                        else if (geometryObject is GeometryInstance)
                        {
                            GeometryInstance geometryInstance = geometryObject as GeometryInstance;
                            geometryInstancesList.Add(geometryInstance);
                            transform = geometryInstance.Transform;
                        }
                    }
                }
            }
            // When the element has no solids of its own, the solids come from the symbol geometry
            // of each geometry instance, moved by that instance's transform into model position.
            if (solidsList.Count == 0 && geometryInstancesList.Count > 0)
            {
                foreach (GeometryInstance geometryInstance in geometryInstancesList)
                {
                    GeometryElement geometryElement = geometryInstance.Symbol.get_Geometry(geometryOptions)?.GetTransformed(geometryInstance.Transform);
                    if (geometryElement != null)
                    {
                        foreach (GeometryObject geometryObject in geometryElement)
                        {
                            if (geometryObject is Solid)
                            {
                                Solid solid = geometryObject as Solid;
                                solidsList.Add(solid);
                            }
                        }
                    }
                }
            }

            if (solidsList.Count > 0)
            {
                foreach (Solid solid in solidsList)
                {
                    if (solid != null && solid.Faces.Size > 0)
                    {
                        ExtrusionAnalyzer extrusionAnalyzer;
                        try
                        {
                            extrusionAnalyzer = ExtrusionAnalyzer.Create(solid, plane, XYZ.BasisZ);
                            Face extrusionBase = extrusionAnalyzer.GetExtrusionBase();

                            foreach (EdgeArray curvesArray in extrusionBase.EdgeLoops)
                            {
                                foreach (Edge edge in curvesArray)
                                {
                                    Curve curve = edge.AsCurveFollowingFace(extrusionBase);
                                    // One arc edge anywhere is enough to set isCircular, but every
                                    // edge, straight or curved, is still added to the output list.
                                    if (curve is Arc)
                                    {
                                        isCircular = true;
                                    }
                                    ACCurve acCurve = new ACCurve();
                                    acCurve.UpdatePointsFromCurveOfLine(curve, height);
                                    pACCurvesListOfColumn.Add(acCurve);
                                }
                            }
                        }
                        catch (Autodesk.Revit.Exceptions.InvalidOperationException)
                        {
                        }
                    }
                }
            }
            return isCircular;
        }
    }
}
