/*
 * Calls Revit API members whose names or signatures differ between Revit releases by compiling
 * small C# classes at run time against the RevitAPI assemblies of the running Revit. Each public
 * method first asks a matching private method to compile its source. That private method picks one
 * of two source strings by the version number the host Revit reports, and stores the
 * CompilerResults in a static field. The public method then creates the compiled class by name
 * through reflection, invokes its one method with the arguments in a fixed order and casts the
 * result back with as. Compilation happens on the first call of each feature, not when this class
 * is loaded.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Reflection;
using System.Windows.Forms;

namespace Pelrazo.Classes
{
    /// <summary>
    /// Class to handle Special code for Revit 2014,2015,2016,2017
    /// </summary>
    public class ACVersionHandler
    {
        #region Private Stuff Compiler Results

        /// <summary>
        /// Each of these seven static fields caches one compile result. It stays null until its
        /// feature is first called, and afterwards it is reused without recompiling, including a
        /// result that holds errors.
        /// </summary>
        private static CompilerResults CompilerResultsToGetEndPoint;
        /// <summary>
        /// Filled by GetCompilerResultsToGetLevel and read by GetLevel.
        /// </summary>
        private static CompilerResults CompilerResultsToGetLevel;
        /// <summary>
        /// Named GetBoundLine, but filled by GetCompilerResultsToCreateBoundLine and read by
        /// GetCreateBoundLine.
        /// </summary>
        private static CompilerResults CompilerResultsToGetBoundLine;
        private static CompilerResults CompilerResultsToGetArc;
        private static CompilerResults CompilerResultsToGetTransformedGeometry;
        /// <summary>
        /// This field and the next use a 2015 version cutoff; the others use 2014.
        /// </summary>
        private static CompilerResults CompilerResultsToGetParameterUsingName;
        private static CompilerResults CompilerResultsToCreateDefinition;

        #endregion Private Stuff Compiler Results

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        private ACVersionHandler()
        {
        }

        #endregion Constructor

        #region Private Methods

        /// <summary>
        /// To get compiler parameters
        /// </summary>
        /// <returns></returns>
        private static CompilerParameters GetCompilerParameters()
        {
            // The reference paths come from the host executable, so the RevitAPI assemblies used
            // for compiling are the ones installed beside the running Revit.exe.
            Process pCurrentProcess = Process.GetCurrentProcess();
            string pProcessModuleFilename = pCurrentProcess.MainModule.FileName;
            // A host path ending in Revit.exe becomes the same folder with RevitAPI.dll. If the
            // file name does not contain Revit.exe, Replace leaves the path unchanged.
            string pReferenceRevitApiDllFilename = pProcessModuleFilename.Replace("Revit.exe", "RevitAPI.dll");
            string pReferenceRevitApiUiDllFilename = pProcessModuleFilename.Replace("Revit.exe", "RevitAPIUI.dll");

            Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();
            // Only System.dll and the two Revit assemblies are referenced, so the generated source
            // can use nothing beyond them and the core library.
            string[] pReferenceAssemblies = { "System.dll", pReferenceRevitApiDllFilename, pReferenceRevitApiUiDllFilename };
            // The output is a class library, not an executable. With GenerateInMemory false the
            // compiler writes the assembly to a file, and CompiledAssembly later loads it from
            // there.
            CompilerParameters pCompilerParameters = new CompilerParameters(pReferenceAssemblies)
            {
                GenerateExecutable = false,
                GenerateInMemory = false
            };

            // A new CompilerParameters object is built for every feature that compiles, so no
            // settings are shared between the seven compilations.
            return (pCompilerParameters);
        }

        /// <summary>
        /// To get bool value if Revit app is 2014 or below
        /// </summary>
        /// <returns></returns>
        public static bool GetIsRevit2014AndBelow()
        {
            // VersionNumber is a string such as 2014. Convert.ToInt32 throws FormatException if it
            // is not a plain integer.
            string pVersionNumber = ACApplication.Application.VersionNumber;
            int iVersionNumber = Convert.ToInt32(pVersionNumber);

            // Example: 2014 gives true, which selects the older source strings; 2015 or any later
            // number gives false.
            return iVersionNumber <= 2014;
        }

        /// <summary>
        /// To get bool value if Revit app is 2015 or below
        /// </summary>
        /// <returns></returns>
        public static bool GetIsRevit2015AndBelow()
        {
            string pVersionNumber = ACApplication.Application.VersionNumber;
            int iVersionNumber = Convert.ToInt32(pVersionNumber);

            // This check is the cutoff for parameter lookup and definition creation: 2015 gives
            // true and selects the older source, 2016 gives false.
            return iVersionNumber <= 2015;
        }

        #endregion Private Methods

        #region Get Level

        /// <summary>
        /// To get Level of an element of document
        /// </summary>
        /// <param name="pElement"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.Level GetLevel(Element pElement)
        {
            // A null element returns null before anything is compiled, so a null argument never
            // triggers compilation.
            if (pElement == null) { return (null); }

            // This compiles only on the first call. False means compilation failed and a message
            // box was already shown, so the method falls through to return null.
            if (GetCompilerResultsToGetLevel())
            {
                // The type name must match the namespace and class declared in the source string
                // exactly, or no instance is created.
                object pObject = CompilerResultsToGetLevel.CompiledAssembly.CreateInstance("Pelrazo.ACGetLevel");
                // Looking the method up by name alone works because the generated class declares
                // only one GetLevel.
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("GetLevel");

                // The order of this array must match the generated method's parameter list,
                // because Invoke binds arguments by position.
                object[] parameters = new object[] { pElement };

                // An exception thrown inside the generated code reaches the caller wrapped in a
                // TargetInvocationException.
                object rValue = pMethodInfo.Invoke(pObject, parameters);

                // as gives null instead of throwing if the returned object is not a Level.
                return (rValue as Autodesk.Revit.DB.Level);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to get Level and returns boolean value after compile.
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToGetLevel()
        {
            // A non-null field means compilation was already attempted. The version check and the
            // compile run again only while the stored result is null.
            if (CompilerResultsToGetLevel == null)
            {
                // The version is read here once, so the chosen source stays fixed for the rest of
                // the process.
                bool bIsRevit2014AndBelow = GetIsRevit2014AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                // Releases up to 2014 read Element.Level directly. 2015 and above read LevelId and
                // look that element up in the element's document.
                string SourceCodeToGetLevel = (bIsRevit2014AndBelow) ? GetSourceCodeToGetLevelForRevit2014AndBelow() : GetSourceCodeToGetLevelForRevit2015AndAbove();

                // Compile errors do not throw here; they are collected in the Errors collection
                // checked below.
                CompilerResultsToGetLevel = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, SourceCodeToGetLevel);
            }

            // Any entry counts as failure, and Errors holds warnings as well as errors, so a
            // warning alone also makes this return false.
            if ((CompilerResultsToGetLevel == null) || (CompilerResultsToGetLevel.Errors.Count > 0))
            {
                // Only the first entry of Errors is shown to the user.
                MessageBox.Show("Error in compiling special code to get Level: " + CompilerResultsToGetLevel.Errors[0].ToString());
                // When this returns false, GetLevel returns null. A caller therefore gets null
                // both when an element has no level and when compilation failed.
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To get source code to get Level for Revit 2014 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetLevelForRevit2014AndBelow()
        {
            // The source is compiled as a standalone file with no using directives, so every Revit
            // type is written with its full namespace.
            string pSourceCodeToGetLevel =
            @"
                namespace Pelrazo
                {
                    public class ACGetLevel
                    {
                        public Autodesk.Revit.DB.Level GetLevel(Autodesk.Revit.DB.Element pElement)
                        {
                            return (pElement.Level);
                        }
                    }
                }
            ";

            return (pSourceCodeToGetLevel);
        }

        /// <summary>
        /// To get source code to get Level for Revit 2015 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetLevelForRevit2015AndAbove()
        {
            // Returns null when LevelId equals InvalidElementId, meaning the element has no level.
            // Otherwise the element is fetched from the element's own document, and as gives null
            // if it is not a Level.
            string pSourceCodeToGetLevel =
            @"
                namespace Pelrazo
                {
                    public class ACGetLevel
                    {
                        public Autodesk.Revit.DB.Level GetLevel(Autodesk.Revit.DB.Element pElement)
                        {
                            if (!(pElement.LevelId.Equals(Autodesk.Revit.DB.ElementId.InvalidElementId)))
                            {
                                return (pElement.Document.GetElement(pElement.LevelId) as Autodesk.Revit.DB.Level);
                            }

                            return (null);
                        }
                    }
                }
            ";

            return (pSourceCodeToGetLevel);
        }

        #endregion Get Level

        #region Get End Point

        /// <summary>
        /// To Get End Point of Curve
        /// </summary>
        /// <param name="pCurve"></param>
        /// <param name="index"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.XYZ GetEndPoint(Curve pCurve, int index)
        {
            // A null curve returns null without compiling anything.
            if (pCurve == null) {
                return (null);
            }

            // Same pattern as GetLevel: compile once, then create and call the generated class
            // through reflection.
            if (GetCompilerResultsToGetEndPoint())
            {
                object pObject = CompilerResultsToGetEndPoint.CompiledAssembly.CreateInstance("Pelrazo.ACGetEndPoint");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("GetEndPoint");

                // index is boxed into the argument array and passed on unchanged, with no range
                // check. Revit uses 0 for the start and 1 for the end of a curve.
                object[] parameters = new object[] { pCurve, index };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.XYZ);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to Get End Point and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToGetEndPoint()
        {
            if (CompilerResultsToGetEndPoint == null)
            {
                bool bIsRevit2014AndBelow = GetIsRevit2014AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                // 2014 and below call the indexed property accessor get_EndPoint; 2015 and above
                // call the GetEndPoint method. Both take the same index.
                string pSourceCodeToGetEndPoint = (bIsRevit2014AndBelow) ? GetSourceCodeToGetEndPointForRevit2014AndBelow() : GetSourceCodeToGetEndPointForRevit2015AndAbove();

                CompilerResultsToGetEndPoint = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToGetEndPoint);
            }

            if ((CompilerResultsToGetEndPoint == null) || (CompilerResultsToGetEndPoint.Errors.Count > 0))
            {
                MessageBox.Show("Error in compiling special code to Get End Point: " + CompilerResultsToGetEndPoint.Errors[0].ToString());
                // A failed compile makes GetEndPoint return null, the same result as a null curve.
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To get source code to Get End Point for Revit 2014 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetEndPointForRevit2014AndBelow()
        {
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACGetEndPoint
                    {
                        public Autodesk.Revit.DB.XYZ GetEndPoint(Autodesk.Revit.DB.Curve pCurve, int index)
                        {
                            return (pCurve.get_EndPoint(index));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        /// <summary>
        /// To get source code to Get End Point for Revit 2015 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetEndPointForRevit2015AndAbove()
        {
            // The class and method names match the older string, so GetEndPoint can create and
            // call either one without knowing which was compiled.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACGetEndPoint
                    {
                        public Autodesk.Revit.DB.XYZ GetEndPoint(Autodesk.Revit.DB.Curve pCurve, int index)
                        {
                            return (pCurve.GetEndPoint(index));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        #endregion Get End Point

        #region Get Create Bound Line

        /// <summary>
        /// To Create Bound Line
        /// </summary>
        /// <param name="pStartPoint"></param>
        /// <param name="pEndPoint"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.Line GetCreateBoundLine(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint)
        {
            // The points are not checked for null here; they go straight to the generated code.
            if (GetCompilerResultsToCreateBoundLine())
            {
                // This reads CompilerResultsToGetBoundLine, which
                // GetCompilerResultsToCreateBoundLine has just filled or confirmed.
                object pObject = CompilerResultsToGetBoundLine.CompiledAssembly.CreateInstance("Pelrazo.ACCreateBoundLine");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("CreateBoundLine");

                // The running application object goes in as the third argument for the older API,
                // which builds lines through the application's Create factory. The 2015 and above
                // source accepts it but ignores it, so one argument list works for both.
                object[] parameters = new object[] { pStartPoint, pEndPoint, ACApplication.Application };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.Line);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to Create new Bound Line and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToCreateBoundLine()
        {
            if (CompilerResultsToGetBoundLine == null)
            {
                bool bIsRevit2014AndBelow = GetIsRevit2014AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                // At or below 2014 this picks the application-factory source; above it, the static
                // Line.CreateBound source.
                string pSourceCodeToBoundLine = (bIsRevit2014AndBelow) ? GetSourceCodeToCreateBoundLineForRevit2014AndBelow() : GetSourceCodeToCreateBoundLineForRevit2015AndAbove();

                CompilerResultsToGetBoundLine = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToBoundLine);
            }

            if ((CompilerResultsToGetBoundLine == null) || (CompilerResultsToGetBoundLine.Errors.Count > 0))
            {
                MessageBox.Show("Error in compiling special code to Create Bound Line: " + CompilerResultsToGetBoundLine.Errors[0].ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To get source code to Create Bound Line for Revit 2014 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateBoundLineForRevit2014AndBelow()
        {
            // The true argument asks NewLine for a bound segment between the two points rather
            // than an unbounded line.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACCreateBoundLine
                    {
                        public Autodesk.Revit.DB.Line CreateBoundLine(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.ApplicationServices.Application pApplication)
                        {
                            return (pApplication.Create.NewLine(pStartPoint, pEndPoint, true));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        /// <summary>
        /// To get source code to Create Bound Line for Revit 2015 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateBoundLineForRevit2015AndAbove()
        {
            // Line.CreateBound is a static factory. The application parameter stays only so both
            // sources share one signature.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACCreateBoundLine
                    {
                        public Autodesk.Revit.DB.Line CreateBoundLine(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.ApplicationServices.Application pApplication)
                        {
                            return (Autodesk.Revit.DB.Line.CreateBound(pStartPoint, pEndPoint));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        #endregion Get Create Bound Line

        #region Get Create Arc

        /// <summary>
        /// To Create Arc
        /// </summary>
        /// <param name="pStartPoint"></param>
        /// <param name="pEndPoint"></param>
        /// <param name="pMidPointOfArc"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.Arc GetArc(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.DB.XYZ pMidPointOfArc)
        {
            // Same compile-once pattern; on failure the method returns null.
            if (GetCompilerResultsToCreateArc())
            {
                object pObject = CompilerResultsToGetArc.CompiledAssembly.CreateInstance("Pelrazo.ACCreateArc");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("CreateArc");

                // The order is start, end, then a point on the arc, plus the application object.
                // The generated code passes the three points on in that order.
                object[] parameters = new object[] { pStartPoint, pEndPoint, pMidPointOfArc, ACApplication.Application };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.Arc);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to create new Arc and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToCreateArc()
        {
            if (CompilerResultsToGetArc == null)
            {
                bool bIsRevit2014AndBelow = GetIsRevit2014AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                // At or below 2014 this picks the NewArc source; above it, the Arc.Create source.
                string pSourceCodeToArc = (bIsRevit2014AndBelow) ? GetSourceCodeToCreateArcForRevit2014AndBelow() : GetSourceCodeToCreateArcForRevit2015AndAbove();

                CompilerResultsToGetArc = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToArc);
            }

            if ((CompilerResultsToGetArc == null) || (CompilerResultsToGetArc.Errors.Count > 0))
            {
                MessageBox.Show("Error in compiling special code to Create Arc: " + CompilerResultsToGetArc.Errors[0].ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To get source code to Create Arc for Revit 2014 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateArcForRevit2014AndBelow()
        {
            // NewArc builds the arc through the application's creation factory, which is why the
            // application object is passed in.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACCreateArc
                    {
                        public Autodesk.Revit.DB.Arc CreateArc(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.DB.XYZ pMidPointOfArc, Autodesk.Revit.ApplicationServices.Application pApplication)
                        {
                            return (pApplication.Create.NewArc(pStartPoint, pEndPoint, pMidPointOfArc));                        
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        /// <summary>
        /// To get source code to Create Arc for Revit 2015 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateArcForRevit2015AndAbove()
        {
            // Arc.Create takes the same three points in the same order as NewArc and ignores the
            // application argument.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACCreateArc
                    {
                        public Autodesk.Revit.DB.Arc CreateArc(Autodesk.Revit.DB.XYZ pStartPoint, Autodesk.Revit.DB.XYZ pEndPoint, Autodesk.Revit.DB.XYZ pMidPointOfArc, Autodesk.Revit.ApplicationServices.Application pApplication)
                        {
                            return (Autodesk.Revit.DB.Arc.Create(pStartPoint, pEndPoint, pMidPointOfArc));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        #endregion Get Create Arc

        #region Get Transformed Geometry

        /// <summary>
        /// To Get Transformed Geometry
        /// </summary>
        /// <param name="pLocationPoint"></param>
        /// <param name="pGeometryElement"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.GeometryElement GetTransformedGeometry(Autodesk.Revit.DB.LocationPoint pLocationPoint, Autodesk.Revit.DB.GeometryElement pGeometryElement)
        {
            // Neither the location point nor the geometry is checked for null before being passed
            // on.
            if (GetCompilerResultsToGetTransformedGeometry())
            {
                object pObject = CompilerResultsToGetTransformedGeometry.CompiledAssembly.CreateInstance("Pelrazo.ACGetTransformedGeometry");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("GetTransformedGeometry");

                // The location supplies both the point and the rotation angle used by the
                // generated transform.
                object[] parameters = new object[] { pLocationPoint, pGeometryElement };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.GeometryElement);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to Get Transformed Geometry and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToGetTransformedGeometry()
        {
            if (CompilerResultsToGetTransformedGeometry == null)
            {
                bool bIsRevit2014AndBelow = GetIsRevit2014AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                // The two sources build the same transform through differently named Transform
                // factories.
                string pSourceCodeToGetTransformedGeometry = (bIsRevit2014AndBelow) ? GetSourceCodeToGetTransformedGeometryForRevit2014AndBelow() : GetSourceCodeToGetTransformedGeometryForRevit2015AndAbove();

                CompilerResultsToGetTransformedGeometry = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToGetTransformedGeometry);
            }

            if ((CompilerResultsToGetTransformedGeometry == null) || (CompilerResultsToGetTransformedGeometry.Errors.Count > 0))
            {
                MessageBox.Show("Error in compiling special code to Get Transformed Geometry: " + CompilerResultsToGetTransformedGeometry.Errors[0].ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To get source code to Get Transformed Geometry for Revit 2014 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetTransformedGeometryForRevit2014AndBelow()
        {
            // Builds a translation to the location point and a rotation about the Z axis through
            // that point by the negated location rotation. It then applies their product,
            // translation times rotation, to the geometry. Example: a Rotation of 0.5 radians
            // gives a rotation of -0.5 about Z.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACGetTransformedGeometry
                    {
                        public Autodesk.Revit.DB.GeometryElement GetTransformedGeometry(Autodesk.Revit.DB.LocationPoint pLocationPoint, Autodesk.Revit.DB.GeometryElement pGeometryElement)
                        {                           
                            Autodesk.Revit.DB.Transform pTransformT = Autodesk.Revit.DB.Transform.get_Translation(pLocationPoint.Point);
                            Autodesk.Revit.DB.Transform pTransformR = Autodesk.Revit.DB.Transform.get_Rotation(pLocationPoint.Point, Autodesk.Revit.DB.XYZ.BasisZ, -pLocationPoint.Rotation);     
                            Autodesk.Revit.DB.GeometryElement pGeometryElementResult = pGeometryElement.GetTransformed(pTransformT * pTransformR);        

                            return (pGeometryElementResult);      
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        /// <summary>
        /// To get source code to Get Transformed Geometry for Revit 2015 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetTransformedGeometryForRevit2015AndAbove()
        {
            // CreateRotationAtPoint takes axis, angle, then point, whereas the older get_Rotation
            // takes point, axis, angle. The values passed are the same.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACGetTransformedGeometry
                    {
                        public Autodesk.Revit.DB.GeometryElement GetTransformedGeometry(Autodesk.Revit.DB.LocationPoint pLocationPoint, Autodesk.Revit.DB.GeometryElement pGeometryElement)
                        {
                            Autodesk.Revit.DB.Transform pTransformT = Autodesk.Revit.DB.Transform.CreateTranslation(pLocationPoint.Point);
                            Autodesk.Revit.DB.Transform pTransformR = Autodesk.Revit.DB.Transform.CreateRotationAtPoint(Autodesk.Revit.DB.XYZ.BasisZ, -pLocationPoint.Rotation, pLocationPoint.Point);
                            Autodesk.Revit.DB.GeometryElement pGeometryElementResult = pGeometryElement.GetTransformed(pTransformT * pTransformR);

                            return (pGeometryElementResult); 
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        #endregion Get Transformed Geometry

        #region Get Parameter Using Name

        /// <summary>
        /// To Get Parameter using name
        /// </summary>
        /// <param name="pElement"></param>
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.Parameter GetParameterUsingName(Element pElement, string parameterName)
        {
            // There is no null check on the element or the name; both go straight to the generated
            // code.
            if (GetCompilerResultsToGetParameterUsingName())
            {
                object pObject = CompilerResultsToGetParameterUsingName.CompiledAssembly.CreateInstance("Pelrazo.ACGetParameterUsingName");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("GetParameterUsingName");

                // The argument order is element first, then name, matching the generated method.
                object[] parameters = new object[] { pElement, parameterName };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.Parameter);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to Get Parameter Using Name and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToGetParameterUsingName()
        {
            if (CompilerResultsToGetParameterUsingName == null)
            {
                // The cutoff here is 2015: 2015 and below compile the get_Parameter source, 2016
                // and above the GetParameters source. The variable name stands as written but
                // holds this 2015 check.
                bool bIsRevit2014AndBelow = GetIsRevit2015AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                string pSourceCodeToGetParameterUsingName = (bIsRevit2014AndBelow) ? GetSourceCodeToGetParameterUsingNameForRevit2015AndBelow() : GetSourceCodeToGetParameterUsingNameForRevit2016AndAbove();

                CompilerResultsToGetParameterUsingName = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToGetParameterUsingName);
            }

            if ((CompilerResultsToGetParameterUsingName == null) || (CompilerResultsToGetParameterUsingName.Errors.Count > 0))
            {
                // As in the other compile methods, only the first entry of Errors is shown.
                MessageBox.Show("Error in compiling special code to GetParameterUsingName: " + CompilerResultsToGetParameterUsingName.Errors[0].ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To Get source code to Get Parameter Using Name for Revit 2015 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetParameterUsingNameForRevit2015AndBelow()
        {
            // get_Parameter with a string returns the single parameter the element has under that
            // name.
            string pSourceCodeToGetParameterUsingName =
            @"
                namespace Pelrazo
                {
                    public class ACGetParameterUsingName
                    {
                        public Autodesk.Revit.DB.Parameter GetParameterUsingName(Autodesk.Revit.DB.Element pElement, string parameterName)
                        {
                            return (pElement.get_Parameter(parameterName));                      
                        }
                    }
                }
            ";

            return (pSourceCodeToGetParameterUsingName);
        }

        /// <summary>
        /// To Get source code to Get Parameter Using Name for Revit 2016 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToGetParameterUsingNameForRevit2016AndAbove()
        {
            // GetParameters can return several parameters that share one name. Only the first is
            // used, and an empty list gives null. Example: two matches return the one at index 0.
            string pSourceCodeToGetParameterUsingName =
            @"
                namespace Pelrazo
                {
                    public class ACGetParameterUsingName
                    {
                        public Autodesk.Revit.DB.Parameter GetParameterUsingName(Autodesk.Revit.DB.Element pElement, string parameterName)
                        {
                            System.Collections.Generic.IList<Autodesk.Revit.DB.Parameter> pParametersList = pElement.GetParameters(parameterName);

                            if (pParametersList.Count > 0)
                            {
                                return (pParametersList[0]);
                            }                            

                            return (null);
                        }
                    }
                }
            ";

            return (pSourceCodeToGetParameterUsingName);
        }

        #endregion Get Parameter Using Name

        #region Create Param Definition

        /// <summary>
        /// To Create Param Definition
        /// </summary>
        /// <param name="pDefinitionGroupParameters"></param>
        /// <param name="pParameterInfo"></param>
        /// <returns></returns>
        public static Autodesk.Revit.DB.Definition CreateDefinition(Autodesk.Revit.DB.DefinitionGroup pDefinitionGroupParameters, ACParameterInfo pParameterInfo)
        {
            // Same compile-once pattern, using the 2015 cutoff.
            if (GetCompilerResultsToCreateDefinition())
            {
                object pObject = CompilerResultsToCreateDefinition.CompiledAssembly.CreateInstance("Pelrazo.ACCreateDefinition");
                MethodInfo pMethodInfo = pObject.GetType().GetMethod("CreateDefinition");

                // Only the name and type are taken from pParameterInfo and passed as separate
                // arguments. This keeps the generated code free of any reference to
                // ACParameterInfo, which the compiler parameters do not reference.
                object[] parameters = new object[] { pDefinitionGroupParameters, pParameterInfo.ParameterName, pParameterInfo.ParameterType };

                object rValue = pMethodInfo.Invoke(pObject, parameters);

                return (rValue as Autodesk.Revit.DB.Definition);
            }

            return (null);
        }

        /// <summary>
        /// To compile source code to Create Param Definition and returns boolean value after compile
        /// </summary>
        /// <returns></returns>
        private static bool GetCompilerResultsToCreateDefinition()
        {
            if (CompilerResultsToCreateDefinition == null)
            {
                // As for parameter lookup, 2015 and below pick the three-argument Create source
                // and 2016 and above the creation-options source.
                bool bIsRevit2014AndBelow = GetIsRevit2015AndBelow();
                CompilerParameters pCompilerParameters = GetCompilerParameters();

                // Compile the code.
                Microsoft.CSharp.CSharpCodeProvider pCSharpCodeProvider = new Microsoft.CSharp.CSharpCodeProvider();

                string pSourceCodeToDefinition = (bIsRevit2014AndBelow) ? GetSourceCodeToCreateDefinitionForRevit2015AndBelow() : GetSourceCodeToCreateDefinitionForRevit2016AndAbove();

                CompilerResultsToCreateDefinition = pCSharpCodeProvider.CompileAssemblyFromSource(pCompilerParameters, pSourceCodeToDefinition);
            }

            if ((CompilerResultsToCreateDefinition == null) || (CompilerResultsToCreateDefinition.Errors.Count > 0))
            {
                MessageBox.Show("Error in compiling special code to Create Definition: " + CompilerResultsToCreateDefinition.Errors[0].ToString());
                return (false);
            }

            return (true);
        }

        /// <summary>
        /// To Get source code to Create Param Definition for Revit 2015 and below
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateDefinitionForRevit2015AndBelow()
        {
            // Calls Definitions.Create with the name, the type and true as the third argument.
            string pSourceCodeToGetEndPoint =
            @" 
                namespace Pelrazo
                {
                    public class ACCreateDefinition
                    {
                        public Autodesk.Revit.DB.Definition CreateDefinition(Autodesk.Revit.DB.DefinitionGroup pDefinitionGroupParameters, string paramterName, Autodesk.Revit.DB.ParameterType paramterType)
                        {
                            return (pDefinitionGroupParameters.Definitions.Create(paramterName, paramterType, true));
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        /// <summary>
        /// To Get source code to Create Param Definition for Revit 2016 and above
        /// </summary>
        /// <returns></returns>
        private static string GetSourceCodeToCreateDefinitionForRevit2016AndAbove()
        {
            // Wraps name and type in ExternalDefinitionCreationOptions and creates the definition
            // from it. No other option is set here.
            string pSourceCodeToGetEndPoint =
            @"
                namespace Pelrazo
                {
                    public class ACCreateDefinition
                    {
                        public Autodesk.Revit.DB.Definition CreateDefinition(Autodesk.Revit.DB.DefinitionGroup pDefinitionGroupParameters, string paramterName, Autodesk.Revit.DB.ParameterType paramterType)
                        {
                            Autodesk.Revit.DB.ExternalDefinitionCreationOptions pExternalDefinitionCreationOptions = new Autodesk.Revit.DB.ExternalDefinitionCreationOptions(paramterName, paramterType);

                            return (pDefinitionGroupParameters.Definitions.Create(pExternalDefinitionCreationOptions));                            
                        }
                    }
                }
            ";

            return (pSourceCodeToGetEndPoint);
        }

        #endregion Create Param Definition
    }
}
