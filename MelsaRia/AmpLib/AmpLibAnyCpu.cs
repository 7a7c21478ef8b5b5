/*
 * Lets callers use the AmpLib image routines without knowing whether the process is 32- or 64-bit.
 * On first use it loads AmpLibNet64.dll or AmpLibNet.dll from the folder that holds this assembly.
 * It caches that assembly and one library object on the instance and forwards every public amp*
 * call through reflection. Each wrapper looks up the named method on the
 * AmpLibNetClasses.AmpLibAPI type, boxes its arguments into an object array and invokes it against
 * the cached object. It copies array slots back into the caller's ref arguments only when the call
 * returns 0. Method lookups are repeated on every call; only the assembly and the object are
 * reused.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Reflection;

namespace MelsaRia.AmpLib
{
    /// <summary>
    /// Each instance keeps its own cached assembly reference and library object, so one instance
    /// reused across calls does the loading and creation work only once.
    /// </summary>
    internal class AmpLibAnyCpu
    {
        /// <summary>
        /// These are the library return codes as this class compares them. Only 0 triggers the
        /// copy-back of ref arguments. Error is only the starting value of each Result and is never
        /// returned on its own, because Invoke either sets Result or throws.
        /// </summary>
        const int Success = 0;
        const int Error = 1;

        /// <summary>
        /// Every GetMethodInfo call in this class resolves its method on this type, and
        /// GetPropertyInfo resolves properties on it as well.
        /// </summary>
        const string AmpLibAPIClassName = "AmpLibNetClasses.AmpLibAPI";
        /// <summary>
        /// This is the type of the object created in oAmpLibAPI and passed as the target to every
        /// Invoke. It is a different type name from the one the methods are looked up on.
        /// </summary>
        const string AmpLibNetClassName = "AmpLibNetClasses.AmpLibNet";

        /// <summary>
        /// Both fields start null and are filled lazily by the AmpLibAssembly and oAmpLibAPI
        /// getters. Nothing here clears them, so after the first successful load the same assembly
        /// and object serve every later call on this instance.
        /// </summary>
        Assembly _AmpLibAssembly = null;
        object _oAmpLib = null;

        /// <summary>
        /// A process with 4-byte pointers is 32-bit. Any other size, such as 8 in a 64-bit process,
        /// selects the 64-bit DLL.
        /// </summary>
        bool Is64()
        {
            return IntPtr.Size != 4;
        }

        /// <summary>
        /// This is the directory of the assembly that contains this class, so the AmpLib DLLs are
        /// looked for beside it rather than beside the host executable.
        /// </summary>
        string BinFolder()
        {
            return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        }

        Assembly AmpLibAssembly
        {
            get
            {
                // The assembly is loaded only once. If LoadFrom throws, for example because the
                // file is absent, the field stays null and the next access tries again.
                if (this._AmpLibAssembly == null)
                {
                    String amplibdll;
                    if (Is64())
                    {
                        amplibdll = "AmpLibNet64.dll";
                    }
                    else
                    {
                        amplibdll = "AmpLibNet.dll";
                    }
                    // LoadFrom is given a full path, so the bitness check above alone decides
                    // which file is read; a 64-bit process always asks for AmpLibNet64.dll.
                    this._AmpLibAssembly = Assembly.LoadFrom(Path.Combine(BinFolder(), amplibdll));
                }
                return this._AmpLibAssembly;
            }
        }

        /// <summary>
        /// The suppression silences an analyzer rule about argument validation and has no effect at
        /// run time.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "Reviewed to prevent run-time exceptions.")]
        private Object oAmpLibAPI
        {
            get
            {
                // CreateInstance returns null when the type is not found in the assembly. In that
                // case the field stays null and creation is tried again on the next access.
                if (this._oAmpLib == null)
                {
                    _oAmpLib = AmpLibAssembly.CreateInstance(AmpLibNetClassName);
                }
                return _oAmpLib;
            }
        }

        /// <exception cref="Exception">Method throws it.</exception>
        private MethodInfo GetMethodInfo(
            string ClassName,
            string MethodName)
        {
            // Throws a plain Exception rather than returning null, so every wrapper stops before
            // building its argument array when the library lacks the class or the method.
            MethodInfo mi = null;

            Type t = AmpLibAssembly.GetType(ClassName);
            if (t == null)
            {
                throw new Exception(String.Format("Class {0} not found in assembly for {1}", ClassName, MethodName));
            }

            // GetMethod by name alone finds public methods only, and it throws
            // AmbiguousMatchException if the named method is overloaded on the library type.
            mi = t.GetMethod(MethodName);

            if (mi == null)
            {
                throw new Exception(String.Format("Method {0} not found in assembly", MethodName));
            }

            return mi;
        }

        /// <summary>
        /// Looks up a public property on the API type. A missing property gives null rather than an
        /// exception, unlike GetMethodInfo, so the caller has to check the result.
        /// </summary>
        private PropertyInfo GetPropertyInfo(
            string PropertyName)
        {
            Type t = AmpLibAssembly.GetType(AmpLibAPIClassName);
            PropertyInfo pi = t.GetProperty(PropertyName);
            
            return pi;
        }
        /* All the class methods */
        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampGetImageMetricsEx(
            IntPtr pWorkImage,
            ref Int32 dx,
            ref Int32 dy,
            ref Int32 ix,
            ref Int32 iy,
            ref Int32 pitch,
            ref Int32 height,
            ref Int32 gdx,
            ref Int32 gdy)
        {
            // Invoke overwrites this starting value before it is read. An exception thrown inside
            // the library reaches the caller wrapped in a TargetInvocationException.
            Int32 Result = Error;

            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampGetImageMetricsEx");
            // The array order must match the library method's parameter order exactly, because
            // Invoke binds arguments by position. Reflection writes ref and out results back into
            // these same slots.
            object[] oAmpFnParams =
            {
                pWorkImage,
                dx,
                dy,
                ix,
                iy,
                pitch,
                height,
                gdx,
                gdy
            };
            // The cast requires the library method to return a boxed Int32; any other return type
            // makes this line throw InvalidCastException.
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            // Values are copied back only on 0. If the library returns 5, say, the caller's ref
            // variables keep their old values, even if the library changed them in the array.
            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                dx = (Int32)oAmpFnParams[1];
                dy = (Int32)oAmpFnParams[2];
                ix = (Int32)oAmpFnParams[3];
                iy = (Int32)oAmpFnParams[4];
                pitch = (Int32)oAmpFnParams[5];
                height = (Int32)oAmpFnParams[6];
                gdx = (Int32)oAmpFnParams[7];
                gdy = (Int32)oAmpFnParams[8];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampDeBackEx(
            IntPtr pwSrc,
            IntPtr pwTemp,
            Int32 nRepairThreshold,
            Int32 nParm,
            ref Int32 anyRemoved)
        {
            Int32 Result = Error;

            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampDeBackEx");
            object[] oAmpFnParams =
            {
                pwSrc,
                pwTemp,
                nRepairThreshold,
                nParm,
                anyRemoved
            };
            // Uses the same five-slot, position-matched pattern. On a 0 result the value the
            // library leaves in slot 4 becomes the caller's anyRemoved.
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pwSrc = (IntPtr)oAmpFnParams[0];
                pwTemp = (IntPtr)oAmpFnParams[1];
                nRepairThreshold = (Int32)oAmpFnParams[2];
                nParm = (Int32)oAmpFnParams[3];
                anyRemoved = (Int32)oAmpFnParams[4];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampCreateWorkImage(
            ref IntPtr pWorkImage,
            ref Int32 MaxWidth,
            ref Int32 MaxHeight)
        {
            Int32 Result = Error;

            // The type and method are looked up by name again on every call; no MethodInfo is
            // cached between calls.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampCreateWorkImage");
            object[] oAmpFnParams = 
            { 
                pWorkImage, 
                MaxWidth, 
                MaxHeight 
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                // On success the handle value the library placed in slot 0 replaces the caller's
                // pWorkImage. On failure the variable stays as passed, for example IntPtr.Zero if
                // that was passed in.
                pWorkImage = (IntPtr)oAmpFnParams[0];
                MaxWidth = (Int32)oAmpFnParams[1];
                MaxHeight = (Int32)oAmpFnParams[2];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampLoadImage(
            ref IntPtr pWorkImage,
            ref String FileName,
            ref String szOpts,
            ref String szCtype,
            ref Int32 imgnum)
        {
            Int32 Result = Error;

            // The strings go into the array as references. On success, whatever string object the
            // library left in each slot is handed back through the ref arguments, including null
            // if it stored null there.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampLoadImage");
            object[] oAmpFnParams =
            {
                pWorkImage,
                FileName,
                szOpts,
                szCtype,
                imgnum
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                FileName = (String)oAmpFnParams[1];
                szOpts = (String)oAmpFnParams[2];
                szCtype = (String)oAmpFnParams[3];
                imgnum = (Int32)oAmpFnParams[4];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampScaleImage(
            ref IntPtr pWorkImage, 
            ref IntPtr pDestImage,
            ref Int32 threshold,
            ref Int32 x_in, ref Int32 x_out, ref Int32 y_in, ref Int32 y_out)
        {
            Int32 Result = Error;

            // Seven slots in a fixed order: both image handles, then the threshold, then the x and
            // y in/out pairs, matching the library signature position by position.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampScaleImage");
            object[] oAmpFnParams =
            {
                pWorkImage,
                pDestImage,
                threshold,
                x_in,
                x_out,
                y_in,
                y_out
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                pDestImage = (IntPtr)oAmpFnParams[1];
                threshold = (Int32)oAmpFnParams[2];
                x_in = (Int32)oAmpFnParams[3];
                x_out = (Int32)oAmpFnParams[4];
                y_in = (Int32)oAmpFnParams[5];
                y_out = (Int32)oAmpFnParams[6];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampSaveImage(
            ref IntPtr pWorkImage,
            ref String szFileName,
            ref String szOpts,
            ref String szCtype,
            ref Int32 KDY)
        {
            Int32 Result = Error;

            // Uses the same five-slot layout as ampLoadImage. A nonzero result leaves every ref
            // argument, including the file name and KDY, exactly as the caller supplied it.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampSaveImage");
            object[] oAmpFnParams =
            {
                pWorkImage,
                szFileName,
                szOpts,
                szCtype,
                KDY
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                szFileName = (String)oAmpFnParams[1];
                szOpts = (String)oAmpFnParams[2];
                szCtype = (String)oAmpFnParams[3];
                KDY = (Int32)oAmpFnParams[4];
            }
            
            return Result;
        }


        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampLoadImageBuffer(
            ref IntPtr pWorkImage,
            String szOpts,
            String szCtype,
            Int32 nIndex,
            ref IntPtr pbyBuffer,
            Int32 nBufferSize)
        {
            Int32 Result = Error;

            // The buffer pointer and its size travel unchanged in slots 4 and 5, and this wrapper
            // does not inspect either value before the call.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampLoadImageBuffer");
            object[] oAmpFnParams =
            {
                pWorkImage,
                szOpts,
                szCtype,
                nIndex,
                pbyBuffer,
                nBufferSize
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                szOpts = (String)oAmpFnParams[1];
                szCtype = (String)oAmpFnParams[2];
                nIndex = (Int32)oAmpFnParams[3];
                pbyBuffer = (IntPtr)oAmpFnParams[4];
                nBufferSize = (Int32)oAmpFnParams[5];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampGetImageResolution(
            ref IntPtr pWorkImage,
            ref Int32 Xres,
            ref Int32 Yres)
        {
            Int32 Result = Error;

            // A three-slot call. On a 0 result, Xres and Yres take whatever the library wrote into
            // slots 1 and 2.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampGetImageResolution");
            object[] oAmpFnParams =
            { 
                pWorkImage, 
                Xres, 
                Yres
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                Xres = (Int32)oAmpFnParams[1];
                Yres = (Int32)oAmpFnParams[2];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampGetGrayImageMetrics(
            ref IntPtr pWorkImage,
            ref Int32 dx,
            ref Int32 dy,
            ref Int32 ix,
            ref Int32 iy,
            ref Int32 pitch,
            ref Int32 height,
            ref Int32 bpp)
        {
            Int32 Result = Error;

            // Eight slots, laid out like ampGetImageMetricsEx up to height, with bpp in slot 7 in
            // place of the gdx and gdy pair.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampGetGrayImageMetrics");
            object[] oAmpFnParams =
            {
                pWorkImage,
                dx,
                dy,
                ix,
                iy,
                pitch,
                height,
                bpp
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                dx = (Int32)oAmpFnParams[1];
                dy = (Int32)oAmpFnParams[2];
                ix = (Int32)oAmpFnParams[3];
                iy = (Int32)oAmpFnParams[4];
                pitch = (Int32)oAmpFnParams[5];
                height = (Int32)oAmpFnParams[6];
                bpp = (Int32)oAmpFnParams[7];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampCreateGrayWorkImage(
            ref IntPtr pWorkImage,
            ref Int32 MaxWidth,
            ref Int32 MaxHeight)
        {
            Int32 Result = Error;

            // The argument layout and copy-back are the same as in ampCreateWorkImage; only the
            // library method name differs.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampCreateGrayWorkImage");
            object[] oAmpFnParams =
            {
                pWorkImage,
                MaxWidth,
                MaxHeight
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                MaxWidth = (Int32)oAmpFnParams[1];
                MaxHeight = (Int32)oAmpFnParams[2];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampCopyImage(
            ref IntPtr pWorkImage,
            ref IntPtr pDestImage)
        {
            Int32 Result = Error;

            // Both handles are ref arguments, so on success the caller receives whatever handle
            // values the library wrote back for the source and the destination.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampCopyImage");
            object[] oAmpFnParams =
            {
                pWorkImage,
                pDestImage
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWorkImage = (IntPtr)oAmpFnParams[0];
                pDestImage = (IntPtr)oAmpFnParams[1];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampDynamicThreshold(
            IntPtr pSrcImage,
            IntPtr pDestImage,
            Double dblPCS,
            Int32 nAbsBlackThresh,
            Int32 nHisto,
            Int32 nLowPass)
        {
            Int32 Result = Error;

            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampDynamicThreshold");
            // dblPCS is boxed as a Double, so the library method must take a double in slot 2, or
            // Invoke throws ArgumentException for the mismatched type.
            object[] oAmpFnParams =
            {
                pSrcImage,
                pDestImage,
                dblPCS,
                nAbsBlackThresh,
                nHisto,
                nLowPass
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pSrcImage = (IntPtr)oAmpFnParams[0];
                pDestImage = (IntPtr)oAmpFnParams[1];
                dblPCS = (Double)oAmpFnParams[2];
                nAbsBlackThresh = (Int32)oAmpFnParams[3];
                nHisto = (Int32)oAmpFnParams[4];
                nLowPass = (Int32)oAmpFnParams[5];
            }

            return Result;
        }

        /// <exception cref="Exception">Method throws it.</exception>
        public Int32 ampFreeImage(
            ref IntPtr pWdest)
        {
            Int32 Result = Error;

            // On a 0 result the caller's pWdest is replaced by the value the library leaves in
            // slot 0. On failure the caller keeps the handle it passed in.
            MethodInfo mi = GetMethodInfo(AmpLibAPIClassName, "ampFreeImage");
            object[] oAmpFnParams =
            {
                pWdest
            };
            Result = (Int32)mi.Invoke(oAmpLibAPI, oAmpFnParams);

            if (Result == Success)
            {
                pWdest = (IntPtr)oAmpFnParams[0];
            }

            return Result;
        }
    }
}
