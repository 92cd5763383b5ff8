/*
 * Wraps a native OCR engine for managed callers. Each RecXxx method turns its managed arguments
 * into ints or raw pointers, calls the static method of the same name on Module, and returns that
 * call's int result unchanged. Strings go out as CoTaskMem copies (ANSI or UTF-16) that are freed
 * in a finally block, and arrays are pinned only while the call runs. StringBuilder outputs are
 * filled by copying a pinned scratch buffer back after the call, and image handles travel as
 * IntPtr values owned by the caller. The nested enums, constants and sequential structs mirror the
 * engine's integer codes and memory layouts, and the class also keeps a process-wide engine path
 * and a static reference to the last constructed instance.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.IO;

namespace Leadtools.Kernel.Ocr
{
    /// <summary>
    /// RecInit and RecQuit are static, so the engine can be started and stopped without an object.
    /// Every other wrapper is an instance method, yet none of them reads instance state: they only
    /// forward to Module.
    /// </summary>
    public sealed class ScanSoftSDK
    {
        /// <summary>
        /// Overwritten by every constructor call, so Instance returns the most recently created
        /// object, or null until one has been created.
        /// </summary>
        private static ScanSoftSDK _instance;
        /// <summary>
        /// Created once by the static constructor and never replaced; within this class it is used
        /// only as the lock target for EnginePath, whose value lives in EnginePathWrapper's static
        /// field.
        /// </summary>
        private static EnginePathWrapper _enginePathWrapper;
        /// <summary>
        /// Public callback slots typed to the nested delegate types; every construction resets both
        /// to null, so a caller assigns them after creating the object.
        /// </summary>
        public PROGMON_CB _progmon;
        public CHECKWORD_CB _checkWord;

        public ScanSoftSDK()
        {
            // Publishing this object before clearing the callbacks means a second ScanSoftSDK
            // replaces the first as the shared instance at once.
            _instance = this;
            _progmon = null;
            _checkWord = null;
        }

        static ScanSoftSDK()
        {
            // A static constructor runs before any static member is used, so the object locked by
            // EnginePath is never null when the property runs.
            _enginePathWrapper = new EnginePathWrapper();
        }

        public static ScanSoftSDK Instance
        {
            get { return _instance; }
        }

		public static string EnginePath
        {
            get 
            {
                // Both accessors lock the same object, so a read cannot overlap a write.
                string strPath = null;
                lock (_enginePathWrapper)
                {
                    strPath = EnginePathWrapper.EnginePath;
                }
                return strPath; 
            }
            set 
            {
                lock (_enginePathWrapper)
                {
                    // Path.GetFullPath resolves a relative value against the process's current
                    // directory at the moment of the set, so later directory changes do not alter
                    // the stored path; it throws for an empty string or invalid characters, so
                    // pass null, not "", to clear the path. Null is stored as string.Empty, which
                    // keeps the getter from ever returning null.
                    if(value != null)
                        EnginePathWrapper.EnginePath = Path.GetFullPath(value);
                    else
                        EnginePathWrapper.EnginePath = string.Empty;
                }
            }
        }

        /// <summary>
        /// Its static constructor sets the stored path to an empty string before first use, and the
        /// value is shared across the whole process; the outer class creates one instance of it
        /// only to lock on.
        /// </summary>
        class EnginePathWrapper
        {
            static EnginePathWrapper() { _enginePath = string.Empty; }
            private static string _enginePath;
            public static string EnginePath { get { return _enginePath; } set { _enginePath = value; } }
        }

        // -----------------------------------------------------------------------------------
        // ENGINE FUNCTIONS
        // ---------

        public static int RecInit(uint Keycode)
        {
            // The key code is passed through unchanged and the native int result comes back as is;
            // this call does not read EnginePath, which only RecInitS-style callers would pass
            // explicitly.
            return Module.RecInit(Keycode);
        }

        public static int RecQuit()
        {
            // No flag here records whether RecInit succeeded, so matching RecInit with RecQuit is
            // left to the caller.
            return Module.RecQuit();
        }

        public unsafe int RecLoadLicenseFile(string pFilename, uint p1, uint p2)
        {
            // StringToCoTaskMemAnsi makes a NUL-terminated copy in the system ANSI code page, so
            // characters outside that code page may be replaced before the engine sees the name. A
            // null pFilename yields IntPtr.Zero and so reaches the engine as a null pointer. The
            // finally block frees the copy even when the native call throws, and its zero check
            // skips the free when nothing was allocated.
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFilename);
            try
            {
                return Module.RecLoadLicenseFile((sbyte*)fileName.ToPointer(), p1, p2);
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecAbortProcess()
        {
            return Module.RecAbortProcess();
        }

        public int RecSetDefaults()
        {
            return Module.RecSetDefaults();
        }

        public unsafe int RecSaveSettings(string pFileName)
        {
            // Same ANSI copy-and-free steps as RecLoadLicenseFile; the copy is released as soon as
            // the native call returns, so the pointer is only valid during the call.
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFileName);
            try
            {
                return Module.RecSaveSettings((sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public unsafe int RecLoadSettings(string pFileName)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFileName);
            try
            {
                return Module.RecLoadSettings((sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecSetImgSource(IMG_SOURCE Imgsource)
        {
            // Like every enum-taking setter in this class, the value is cast to int without a
            // range check, so an int cast to IMG_SOURCE that matches no member is forwarded as
            // well.
            return Module.RecSetImgSource((int)Imgsource);
        }

        public unsafe int RecGetImgPalette(IntPtr hImg, byte[] palette)
        {
            // The palette is pinned so the engine can write into it through a raw pointer. Only
            // its address crosses the call, not its length, so the caller must size the array for
            // whatever the engine writes. A null array throws before the native call, and the
            // finally block frees the handle only if it was allocated.
            GCHandle handle = GCHandle.Alloc(palette, GCHandleType.Pinned);
            try
            {
                // Index 0 gives the first element's address, which stays fixed only because the
                // pinned handle above keeps the garbage collector from moving the array.
                byte* data = (byte*)Marshal.UnsafeAddrOfPinnedArrayElement(palette, 0).ToPointer();
                return Module.RecGetImgPalette((tagRECIMGSTRUCT*)hImg.ToPointer(), data);
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        /// <summary>
        /// Same pinning as RecGetImgPalette, but here the engine reads the palette; the pin ends
        /// when the call returns, so the address is only guaranteed stable during the call.
        /// </summary>
        public unsafe int RecSetImgPalette(IntPtr hImg, byte[] palette)
        {
            GCHandle handle = GCHandle.Alloc(palette, GCHandleType.Pinned);
            try
            {
                byte* data = (byte*)Marshal.UnsafeAddrOfPinnedArrayElement(palette, 0).ToPointer();
                return Module.RecSetImgPalette((tagRECIMGSTRUCT*)hImg.ToPointer(), data);
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public int RecSetImgResolEnhancement(IMG_RESENH res)
        {
            return Module.RecSetImgResolEnhancement((int)res);
        }

        /// <summary>
        /// hImg is reinterpreted as a tagRECIMGSTRUCT pointer with no check, as in every method
        /// here taking hImg, so whatever the caller holds, IntPtr.Zero included, reaches the engine
        /// as is.
        /// </summary>
        public unsafe int RecFreeImg(IntPtr hImg)
        {
            return Module.RecFreeImg((tagRECIMGSTRUCT*)hImg.ToPointer());
        }

        public unsafe int RecPreprocessImg(IntPtr hImg)
        {
            return Module.RecPreprocessImg((tagRECIMGSTRUCT*)hImg.ToPointer());
        }

        public int RecSetImgConvMode(IMG_CONVERSION Conversion)
        {
            return Module.RecSetImgConvMode((int)Conversion);
        }

        /// <summary>
        /// Takes the same IMG_CONVERSION enum as RecSetImgConvMode but forwards it to a separate
        /// native setter, so the two modes are set independently.
        /// </summary>
        public int RecSetImgBinarizationMode(IMG_CONVERSION BWConversion)
        {
            return Module.RecSetImgBinarizationMode((int)BWConversion);
        }

        public int RecSetImgRotation(IMG_ROTATE ImgRotate)
        {
            return Module.RecSetImgRotation((int)ImgRotate);
        }

        /// <summary>
        /// The three enums are forwarded in parameter order as plain ints; their distinct types
        /// stop arguments being swapped at compile time, but values cast from int are not
        /// range-checked.
        /// </summary>
        public int RecSetImgFormat(IMG_LINEORDER Lineord, IMG_PADDING Padding, IMG_RGBORDER Rgbord)
        {
            return Module.RecSetImgFormat((int)Lineord, (int)Padding, (int)Rgbord);
        }

        public unsafe int RecReadImg(byte[] pBuff)
        {
            // The engine receives only the buffer's address, not its length, so the array must be
            // large enough for what the engine writes; the pin ends when the call returns.
            GCHandle handle = GCHandle.Alloc(pBuff, GCHandleType.Pinned);
            try
            {
                byte* data = (byte*)Marshal.UnsafeAddrOfPinnedArrayElement(pBuff, 0).ToPointer();
                return Module.RecReadImg(data);
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public int RecStopReadImg()
        {
            return Module.RecStopReadImg();
        }

        /// <summary>
        /// bAppend is an int rather than a bool and is forwarded unchanged; the file name uses the
        /// ANSI copy that is freed in finally.
        /// </summary>
        public unsafe int RecSaveImg(string pFilename, IMF_FORMAT Imgfileformat, IntPtr hImg, int bAppend)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFilename);
            try
            {
                return Module.RecSaveImg((sbyte*)fileName.ToPointer(), (int)Imgfileformat, (tagRECIMGSTRUCT*)hImg.ToPointer(), bAppend);
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecSetDecompMethod(IMG_DECOMP Algorithm)
        {
            return Module.RecSetDecompMethod((int)Algorithm);
        }

        /// <summary>
        /// Like the other b-prefixed int parameters in this class, bEnable is passed as a raw int;
        /// values other than 0 and 1 are not normalized here.
        /// </summary>
        public int RecSetNongriddedTableDetect(int bEnable)
        {
            return Module.RecSetNongriddedTableDetect(bEnable);
        }

        public int RecSetForceSingleColumn(int bForceSingle)
        {
            return Module.RecSetForceSingleColumn(bForceSingle);
        }

        /// <summary>
        /// pRect is reinterpreted as a tagRECT pointer with no check, so the caller provides and
        /// owns that memory; IntPtr.Zero reaches the engine as a null pointer.
        /// </summary>
        public unsafe int RecLocateZones(IntPtr hImg, IntPtr pRect)
        {
            return Module.RecLocateZones((tagRECIMGSTRUCT*)hImg.ToPointer(), (tagRECT*)pRect.ToPointer());
        }

        /// <summary>
        /// n is forwarded unchanged; no range check on the zone index happens on the managed side.
        /// </summary>
        public unsafe int RecDeleteZone(IntPtr hImg, int n)
        {
            return Module.RecDeleteZone((tagRECIMGSTRUCT*)hImg.ToPointer(), n);
        }

        public unsafe int RecDeleteAllZone(IntPtr hImg)
        {
            return Module.RecDeleteAllZone((tagRECIMGSTRUCT*)hImg.ToPointer());
        }

        public unsafe int RecSaveZones(IntPtr hImg, string pFileName)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFileName);
            try
            {
                // The image pointer and the ANSI file name go to the engine together; RecLoadZones
                // below takes the same pair in the same order.
                return Module.RecSaveZones((tagRECIMGSTRUCT*)hImg.ToPointer(), (sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public unsafe int RecLoadZones(IntPtr hImg, string pFileName)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFileName);
            try
            {
                return Module.RecLoadZones((tagRECIMGSTRUCT*)hImg.ToPointer(), (sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecSetDefaultFillingMethod(FILLINGMETHOD fmtype)
        {
            return Module.RecSetDefaultFillingMethod((int)fmtype);
        }

        /// <summary>
        /// The filter is cast to int, so combined bit masks built from CHR_FILTER members reach the
        /// engine even when no enum member has that value.
        /// </summary>
        public int RecSetDefaultFilter(CHR_FILTER Glfilter)
        {
            return Module.RecSetDefaultFilter((int)Glfilter);
        }

        public unsafe int RecSetLanguages([In, Out] LANG_ENA[] pLanguages)
        {
            // LANG_ENA is backed by int, so the pinned enum array has the same memory as an int
            // array and is handed over as int*. Only the address crosses, so the array length must
            // match what the engine reads. Because the engine works on the caller's array
            // directly, any writes it makes land in that array.
            GCHandle handle = GCHandle.Alloc(pLanguages, GCHandleType.Pinned);
            try
            {
                int* languages = (int*)Marshal.UnsafeAddrOfPinnedArrayElement(pLanguages, 0).ToPointer();
                return Module.RecSetLanguages(languages);
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecGetLanguages([In, Out] LANG_ENA[] pLanguages)
        {
            // Same pinning as RecSetLanguages; entries the engine writes come back as LANG_ENA
            // values, and an int other than 0 or 1 still fits in the enum, just without a name.
            GCHandle handle = GCHandle.Alloc(pLanguages, GCHandleType.Pinned);
            try
            {
                int* languages = (int*)Marshal.UnsafeAddrOfPinnedArrayElement(pLanguages, 0).ToPointer();
                return Module.RecGetLanguages(languages);
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecSetLanguagesPlus(string pLanguagesPlus)
        {
            // Unlike the file-name methods this uses StringToCoTaskMemUni, so the text reaches the
            // engine as NUL-terminated UTF-16 and no character is lost to a code page; a null
            // string still arrives as a null pointer.
            IntPtr languages = Marshal.StringToCoTaskMemUni(pLanguagesPlus);
            try
            {
                return Module.RecSetLanguagesPlus((ushort*)languages.ToPointer());
            }
            finally
            {
                if (languages != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(languages);
            }
        }

        public unsafe int RecGetLanguagesPlus(StringBuilder pLanguagesPlus, uint iSize)
        {
            // The char buffer of iSize elements is preloaded with the builder's current text, so
            // pLanguagesPlus.Length must not exceed iSize or CopyTo throws before the engine is
            // called. After the call the builder receives the whole buffer: with iSize 8, an empty
            // builder and an engine that writes "ab", the builder ends with length 8, the last six
            // characters being '\0'.
            char[] buffer = new char[iSize];
            pLanguagesPlus.CopyTo(0, buffer, 0, pLanguagesPlus.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                // char is a 16-bit UTF-16 code unit, so the pinned char array can be passed as
                // ushort* with no conversion.
                ushort* data = (ushort*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetLanguagesPlus(data, iSize);
                // Remove followed by Append replaces the contents of the caller's own
                // StringBuilder, so the result reaches the caller through the object they passed
                // in, not a new one.
                pLanguagesPlus.Remove(0, pLanguagesPlus.Length);
                pLanguagesPlus.Append(buffer);
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecSetFilterPlus(string pFilterPlus)
        {
            // Uses the same UTF-16 copy as RecSetLanguagesPlus, not the ANSI copy of the file-name
            // methods.
            IntPtr filter = Marshal.StringToCoTaskMemUni(pFilterPlus);
            try
            {
                return Module.RecSetFilterPlus((ushort*)filter.ToPointer());
            }
            finally
            {
                if (filter != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(filter);
            }
        }

        public int RecSetRMTradeoff(RMTRADEOFF Tradeoff)
        {
            return Module.RecSetRMTradeoff((int)Tradeoff);
        }

        public int RecSetMorFaxed(int bFaxed)
        {
            return Module.RecSetMorFaxed(bFaxed);
        }

        public int RecSetHnrStyle(HNR_STYLE Style)
        {
            return Module.RecSetHnrStyle((int)Style);
        }

        public int RecSetOmrParams(int bFill, OMR_FRAME frame, OMR_SENSE sensitivity)
        {
            return Module.RecSetOmrParams(bFill, (int)frame, (int)sensitivity);
        }

        public int RecSetSpell(int bChksubsystem)
        {
            return Module.RecSetSpell(bChksubsystem);
        }

        public int RecSetSpellCorrection(int bCorrection)
        {
            return Module.RecSetSpellCorrection(bCorrection);
        }

        /// <summary>
        /// LANGUAGES has negative members (LANG_NO -1, LANG_AUTO -2, LANG_UD -3), and the cast
        /// keeps the sign, so these reach the engine as negative ints.
        /// </summary>
        public int RecSetSpellLanguage(LANGUAGES SpellLang)
        {
            return Module.RecSetSpellLanguage((int)SpellLang);
        }

        public unsafe int RecSetUserDictionary(IntPtr pFilename, IntPtr pDefaultSection)
        {
            // This overload takes pointers the caller already owns, for example memory from
            // StringToCoTaskMemAnsi, and neither allocates nor frees them; the string overload
            // below does both around the same native call.
            return Module.RecSetUserDictionary((sbyte*)pFilename.ToPointer(), (sbyte*)pDefaultSection.ToPointer());
        }

        public unsafe int RecSetUserDictionary(string pFilename, string pDefaultSection)
        {
            // Each name becomes its own ANSI copy. Either may be null and arrive as a null
            // pointer, and each copy is freed after its own zero check, so a null in one does not
            // keep the other from being released.
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFilename);
            IntPtr section = Marshal.StringToCoTaskMemAnsi(pDefaultSection);
            try
            {
                return Module.RecSetUserDictionary((sbyte*)fileName.ToPointer(), (sbyte*)section.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
                if (section != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(section);
            }
        }

        public unsafe int RecGetUserDictionary(StringBuilder pFilename, uint iSize1, StringBuilder pDefaultSection, uint iSize2)
        {
            // Each builder is ASCII-encoded into a zeroed byte buffer of its given size, so a
            // builder longer than that size makes Array.Copy throw before the engine runs. ASCII
            // encoding turns any non-ASCII character into '?'. On the way back every byte becomes
            // one character, zeros included: with iSize1 20 the filename builder always ends with
            // 20 characters.
            byte[] fileNameBuffer = new byte[iSize1];
            Array.Copy(Encoding.ASCII.GetBytes(pFilename.ToString()), fileNameBuffer, pFilename.Length);
            byte[] sectionBuffer = new byte[iSize2];
            Array.Copy(Encoding.ASCII.GetBytes(pDefaultSection.ToString()), sectionBuffer, pDefaultSection.Length);

            GCHandle fileNameHandle = GCHandle.Alloc(fileNameBuffer, GCHandleType.Pinned);
            GCHandle sectionHandle = GCHandle.Alloc(sectionBuffer, GCHandleType.Pinned);
            try
            {
                // Module takes sbyte* here, and reinterpreting the pinned byte arrays leaves the
                // bits untouched.
                sbyte* fileName = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(fileNameBuffer, 0).ToPointer();
                sbyte* section = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(sectionBuffer, 0).ToPointer();
                // Each buffer's size is passed next to its pointer, so the engine is told the real
                // capacity of the arrays allocated above.
                int result = Module.RecGetUserDictionary(fileName, iSize1, section, iSize2);
                pFilename.Remove(0, pFilename.Length);
                pFilename.Append(Encoding.ASCII.GetChars(fileNameBuffer));
                pDefaultSection.Remove(0, pDefaultSection.Length);
                pDefaultSection.Append(Encoding.ASCII.GetChars(sectionBuffer));
                return result;
            }
            finally
            {
                fileNameHandle.Free();
                sectionHandle.Free();
            }
        }

        public int RecOpenMaintenanceUD()
        {
            // Opening, saving and closing user-dictionary maintenance are three separate calls,
            // and no state is kept here, so any order they require is enforced only on the native
            // side.
            return Module.RecOpenMaintenanceUD();
        }

        public unsafe int RecSaveUD(string pFilename)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pFilename);
            try
            {
                return Module.RecSaveUD((sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecCloseMaintenanceUD()
        {
            return Module.RecCloseMaintenanceUD();
        }

        public unsafe int RecGetFirstSectionUD(StringBuilder pSection, uint buflen)
        {
            // Same ASCII round trip as RecGetUserDictionary with one buffer of buflen bytes:
            // pSection.Length must not exceed buflen, and the builder comes back exactly buflen
            // characters long.
            byte[] buffer = new byte[buflen];
            Array.Copy(Encoding.ASCII.GetBytes(pSection.ToString()), buffer, pSection.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                sbyte* section = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetFirstSectionUD(section, buflen);
                pSection.Remove(0, pSection.Length);
                pSection.Append(Encoding.ASCII.GetChars(buffer));
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecGetNextSectionUD(StringBuilder pSection, uint buflen)
        {
            // Identical to RecGetFirstSectionUD except for the native function called; the
            // builder's current text is copied into the buffer before the call here too.
            byte[] buffer = new byte[buflen];
            Array.Copy(Encoding.ASCII.GetBytes(pSection.ToString()), buffer, pSection.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                sbyte* section = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetNextSectionUD(section, buflen);
                pSection.Remove(0, pSection.Length);
                pSection.Append(Encoding.ASCII.GetChars(buffer));
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecAddItemUD(string pSection, string pUDitem, uint itemattrib)
        {
            // Section and item use different encodings: pSection becomes an ANSI copy and pUDitem
            // a UTF-16 copy, matching the sbyte* and ushort* parameters of the native call.
            // itemattrib is forwarded raw; MY_UI_REGEXP (1) is the one attribute constant defined
            // in this class.
            IntPtr section = Marshal.StringToCoTaskMemAnsi(pSection);
            IntPtr item = Marshal.StringToCoTaskMemUni(pUDitem);
            try
            {
                return Module.RecAddItemUD((sbyte*)section.ToPointer(), (ushort*)item.ToPointer(), itemattrib);
            }
            finally
            {
                if (section != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(section);
                if (item != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(item);
            }
        }

        public unsafe int RecDeleteItemUD(string pSection, string pUDitem, uint itemattrib)
        {
            // Same three arguments with the same encodings as RecAddItemUD, freed the same way.
            IntPtr section = Marshal.StringToCoTaskMemAnsi(pSection);
            IntPtr item = Marshal.StringToCoTaskMemUni(pUDitem);
            try
            {
                return Module.RecDeleteItemUD((sbyte*)section.ToPointer(), (ushort*)item.ToPointer(), itemattrib);
            }
            finally
            {
                if (section != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(section);
                if (item != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(item);
            }
        }

        public unsafe int RecRecognize(IntPtr hImg, string pRDFileName)
        {
            // The RD file name is also taken by RecConvert2Doc and RecWriteRDFile, and each makes
            // its own ANSI copy that is freed when its call returns.
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pRDFileName);
            try
            {
                return Module.RecRecognize((tagRECIMGSTRUCT*)hImg.ToPointer(), (sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecSetParalelRecognition(int bEnable)
        {
            return Module.RecSetParalelRecognition(bEnable);
        }

        public unsafe int RecConvert2Doc(string pRDFileName, string pDocFileName)
        {
            // Two ANSI copies, one per file name, freed separately in finally, so a null in one
            // argument does not block freeing the other.
            IntPtr rdFileName = Marshal.StringToCoTaskMemAnsi(pRDFileName);
            IntPtr docFileName = Marshal.StringToCoTaskMemAnsi(pDocFileName);
            try
            {
                return Module.RecConvert2Doc((sbyte*)rdFileName.ToPointer(), (sbyte*)docFileName.ToPointer());
            }
            finally
            {
                if (rdFileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(rdFileName);
                if (docFileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(docFileName);
            }
        }

        public int RecSetRejectionSymbol([MarshalAs(UnmanagedType.U2)] char Rejchar)
        {
            // The char is passed to Module as its 16-bit code unit; MY_UNICODE_REJECTED (65533)
            // fits in this parameter.
            return Module.RecSetRejectionSymbol(Rejchar);
        }

        public int RecSetMissingSymbol([MarshalAs(UnmanagedType.U2)] char MissSym)
        {
            return Module.RecSetMissingSymbol(MissSym);
        }

        public unsafe int RecSetTextFormat(string pFormatName)
        {
            // Text-format names go out as ANSI copies, like file names.
            IntPtr formatName = Marshal.StringToCoTaskMemAnsi(pFormatName);
            try
            {
                return Module.RecSetTextFormat((sbyte*)formatName.ToPointer());
            }
            finally
            {
                if (formatName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(formatName);
            }
        }

        public unsafe int RecGetTextFormat(StringBuilder pFormatName, uint buflen)
        {
            // The three text-format getters share this body and differ only in the native function
            // called: the builder must not be longer than buflen, and it comes back exactly buflen
            // characters long, trailing zeros included.
            byte[] buffer = new byte[buflen];
            Array.Copy(Encoding.ASCII.GetBytes(pFormatName.ToString()), buffer, pFormatName.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                sbyte* formatName = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetTextFormat(formatName, buflen);
                pFormatName.Remove(0, pFormatName.Length);
                pFormatName.Append(Encoding.ASCII.GetChars(buffer));
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecGetFirstTextFormat(StringBuilder pFormatName, uint buflen)
        {
            byte[] buffer = new byte[buflen];
            Array.Copy(Encoding.ASCII.GetBytes(pFormatName.ToString()), buffer, pFormatName.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                sbyte* formatName = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetFirstTextFormat(formatName, buflen);
                pFormatName.Remove(0, pFormatName.Length);
                pFormatName.Append(Encoding.ASCII.GetChars(buffer));
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public unsafe int RecGetNextTextFormat(StringBuilder pFormatName, uint buflen)
        {
            byte[] buffer = new byte[buflen];
            Array.Copy(Encoding.ASCII.GetBytes(pFormatName.ToString()), buffer, pFormatName.Length);
            GCHandle handle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
            try
            {
                sbyte* formatName = (sbyte*)Marshal.UnsafeAddrOfPinnedArrayElement(buffer, 0).ToPointer();
                int result = Module.RecGetNextTextFormat(formatName, buflen);
                pFormatName.Remove(0, pFormatName.Length);
                pFormatName.Append(Encoding.ASCII.GetChars(buffer));
                return result;
            }
            finally
            {
                if (handle.IsAllocated)
                    handle.Free();
            }
        }

        public int RecSetOutputLevel(OUTPUTLEVEL outLevel)
        {
            // OUTPUTLEVEL runs from FULLFORMAT 0 to RFC 3, so an unset value means FULLFORMAT.
            return Module.RecSetOutputLevel((int)outLevel);
        }

        /// <summary>
        /// Length is passed as given and is never compared with pLetter.Length, so it must not
        /// exceed the array's element count. A null array throws NullReferenceException and an
        /// empty one IndexOutOfRangeException at &amp;pLetter[0], both before the engine is called.
        /// </summary>
        public unsafe int RecPutLetters(IntPtr hImg, LETTER[] pLetter, int Length)
        {
            // .NET Framework refuses a pinned GCHandle on LETTER (its char fields are not blittable), so fixed pins the array.
            fixed (LETTER* pinned = &pLetter[0])
            {
                // The cast relies on LETTER's explicit 36-byte layout matching tagLETTER; moving
                // any FieldOffset in LETTER changes what the engine reads for every element after
                // the first.
                tagLETTER* letters = (tagLETTER*)pinned;
                return Module.RecPutLetters((tagRECIMGSTRUCT*)hImg.ToPointer(), letters, Length);
            }
        }

        public unsafe int RecWriteRDFile(IntPtr hImg, string pRDFileName)
        {
            IntPtr fileName = Marshal.StringToCoTaskMemAnsi(pRDFileName);
            try
            {
                return Module.RecWriteRDFile((tagRECIMGSTRUCT*)hImg.ToPointer(), (sbyte*)fileName.ToPointer());
            }
            finally
            {
                if (fileName != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(fileName);
            }
        }

        public int RecFreeText()
        {
            return Module.RecFreeText();
        }

        /// <summary>
        /// Unlike static RecInit this is an instance method and also takes a binary path as an ANSI
        /// string; EnginePath is not read here, so the path comes only from pENGBinPath.
        /// </summary>
        public unsafe int RecInitS(uint Keycode, string pENGBinPath)
        {
            IntPtr binPath = Marshal.StringToCoTaskMemAnsi(pENGBinPath);
            try
            {
                return Module.RecInitS(Keycode, (sbyte*)binPath.ToPointer());
            }
            finally
            {
                if (binPath != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(binPath);
            }
        }


        public const int MY_NO_MORE_PAGE = -1;

        // image types for functions RecGetImageInfo, RecGetVerImageInfo
        public const int MY_ITYPE_BW       =   1;    // image is in BW format
        /// <summary>
        /// At MY_ITYPE_TRUECOLOR's 24 bits one pixel takes 3 bytes, so a 100-pixel row needs 300
        /// bytes before any padding; at MY_ITYPE_BW's 1 bit the same row needs 13 bytes, 100 / 8
        /// rounded up.
        /// </summary>
        public const int MY_ITYPE_GRAY4    =   4;    // image is in gray-4 format
        public const int MY_ITYPE_8BIT     =   8;    // image is in 8-bits per pixel gray-scale format
        public const int MY_ITYPE_TRUECOLOR=  24;    // image is in 24-bits per pixel true-color format


        // Block types for zone definition. Used for RSD internal reasons!!
        public const byte MY_WT_FLOW =      (byte)'1';  //    /* block of flow text (in one or many columns)  */
        /// <summary>
        /// Stored as single ASCII bytes from char literals so they fit ZONE.type, which is a byte.
        /// Several differ only by case ('h' and 'H', 'c' and 'C', 'g' and 'G'), so comparisons must
        /// be case-sensitive.
        /// </summary>
        public const byte MY_WT_TABLE  =    (byte)'t';  //    /* table block                                  */
        public const byte MY_WT_GRAPHIC  =  (byte)'g';  //    /* graphic rectangular block (photo or art)     */
        public const byte MY_WT_COLUMN  =   (byte)'h';  //    /* not used in Omnipage Pro 10                  */
        public const byte MY_WT_HEADER =    (byte)'H';  //    /* header block (it belongs to each page)       */
        public const byte MY_WT_FOOTER =    (byte)'F';  //    /* footer block (it belongs to each page)       */
        public const byte MY_WT_CAPTION =   (byte)'c';  //    /* caption, pullquote, sidebar etc.             */
        public const byte MY_WT_TITLE =     (byte)'C';  //    /* heading, title, call-to-action etc.          */
        public const byte MY_WT_OTHER =     (byte)'0';  //    /* other type of block (for internal purpose)   */
        public const byte MY_WT_SGRAPHIC =  (byte)'G';  //    /* not used in Omnipage Pro 10                  */
        public const byte MY_WT_HORZTEXT =  (byte)'O';  //    /* horizontal Japanese block                    */
        public const byte MY_WT_VERTTEXT =  (byte)'E';  //    /* vertical   Japanese block                    */

        // Parameter values for function RecSetPassDict (passing control of languages)
        public const int MY_CHK_LANGDICT_PROHIBIT   =      0x01;    // Bit flags 
        /// <summary>
        /// The setting bits combine into ZONE.chk_control, for example MY_CHK_IGNORE_CASE |
        /// MY_CHK_PASS_LINES = 0x20 | 0x40 = 0x60 (96). The group starting at 65536 (0x10000) uses
        /// bits 16 to 19, so it never overlaps any setting bit up to 512.
        /// </summary>
        public const int MY_CHK_USERDICT_PROHIBIT   =      0x02;    // 
        public const int MY_CHK_CHECKCBF_PROHIBIT   =      0x04;    //
        public const int MY_CHK_VERTDICT_PROHIBIT   =      0x08;    //
        public const int MY_CHK_IGNORE_WHITESPACE   =      0x10;    /* whitespaces ignored in case-sensitive search */
        public const int MY_CHK_IGNORE_CASE         =      0x20;    /* switch off case-sensitive search if set*/
        public const int MY_CHK_PASS_LINES          =      0x40;    /* pass line only algorithm if set */
        public const int MY_CHK_CORRECTION_DISABLED =      0x80;    /* do not use check-words for zone */
        public const int MY_CHK_INCLUDE_PUNCTUATION =       256;    /* do not ignore punctuation symbols in check-word strings*/
        public const int MY_CHK_CORRECT_PROPERNAMES =       512;    /* correct proper names */
        public const int MY_CHK_LANGDICT_USED       =     65536;    // Bit flags for what was actually used for last checking
        public const int MY_CHK_USERDICT_USED       =    131072;    //
        public const int MY_CHK_CHECKCBF_USED       =    262144;    //
        public const int MY_CHK_VERTDICT_USED       =    524288;    //

        // Maximal length of UD section
        public const int MY_MAXSECTNAMELEN  = 17; 
        /// <summary>
        /// MY_MAXSECTNAMELEN above also fixes ZONE.chk_sect at 17 inline bytes, so changing it
        /// changes ZONE's marshaled size.
        /// </summary>
        public const int MY_MAXUDITEMLEN    = 64;

        // User dictionary item attributes 
        public const int MY_UI_REGEXP   =      1;

        // Font styles flags, can be combined 
        public const int MY_CR_NONE         = 0;
        /// <summary>
        /// The colour bits combine: MY_CR_RED | MY_CR_GREEN = 4 | 2 = 6, and adding MY_CR_INTENSIVE
        /// gives 14; MY_CR_NONE, 0, sets no bit.
        /// </summary>
        public const int MY_CR_RED          = 4; // turned on bit
        public const int MY_CR_GREEN        = 2; // turned on bit
        public const int MY_CR_BLUE         = 1; // turned on bit
        public const int MY_CR_INTENSIVE    = 8; // this means we will have only two colors: Black and intensive colors (depending on RED/GREEN/BLUE bits)


        // Font styles predefined types (values for RecSetFontStyle)
        public const int MY_PROPORTSERIF        = 0;   /* proportional serif             */
        /// <summary>
        /// Unlike the MY_CR bits these are consecutive values 0 to 4, one style per value, so they
        /// are not meant to be OR-ed together.
        /// </summary>
        public const int MY_PROPORTSANSSERIF    = 1;   /* proportional sanserif          */
        public const int MY_MONOSERIF           = 2;   /* monospace,serif                */
        public const int MY_MONOSANSSERIF       = 3;   /* monospace,sanserif             */
        public const int MY_PREDEFFONT          = 4;   /* predefined font style settings */

        //* Char's formatting attributes definitions.
        //* NOTE: Only one attribute could be actively set in the dwValue of the OUTLETTER structure.
        public const int MY_R_ENDOFLINE     = ( 1 );  // there is an explicit <eol> before this letter */
        /// <summary>
        /// The two MY_R groups reuse the same bit values: MY_R_ENDOFPARA and MY_R_ITALIC are both
        /// 2, and MY_R_ENDOFLINE and MY_R_SUBSCRIPT are both 1, so a bit alone does not tell which
        /// group it came from. MY_R_PROPORC and MY_R_PROPORTIONAL are two names for 64.
        /// </summary>
        public const int MY_R_ENDOFPARA     = ( 2 );  // there is an explicit <eop> before this letter */
        public const int MY_R_ENDOFWORD     = ( 4 );  // there is an explicit <eow> before this letter */
        public const int MY_R_ENDOFZONE     = ( 8 );  // there is an explicit <eoz> before this letter */
        public const int MY_R_ENDOFPAGE     = ( 16 ); // there is an explicit <eop> before this letter */
        public const int MY_R_ENDOFCELL     = ( 32 ); // there is an explicit <eoc> before this letter */
        public const int MY_R_RESERVED0     = ( 64 ); // unused for internal purposes */
        public const int MY_R_RESERVED1     = ( 128 ); // unused for internal purposes */
        public const int MY_R_ITALIC        =  ( 2 );  // direct formatting is italic                   */
        public const int MY_R_BOLD          =  ( 8 );  // direct formatting is bold     */
        public const int MY_R_SANSSERIF     = ( 16 );  // sans serif typeface           */
        public const int MY_R_SERIF         = ( 32 );  // serif typeface                */
        public const int MY_R_PROPORC       = ( 64 );  // proportional spacing          */
        public const int MY_R_PROPORTIONAL  = ( 64 );
        public const int MY_R_UNDERLINE     = (128 );  // underline text                        */
        public const int MY_R_SUPERSCRIPT   =  ( 4 );  // superscript subscript text (direct formatting value is superscript)    */
        public const int MY_R_SUBSCRIPT     =  ( 1 );  // superscript subscript text (direct formatting value is subscript)axis  */


        /// <summary>
        /// 65533 is 0xFFFD, the Unicode replacement character, so it fits the 16-bit char taken by
        /// RecSetRejectionSymbol and LETTER's code fields.
        /// </summary>
        public const int MY_UNICODE_REJECTED = 65533; // which char is given for rejected symbol in ScanSoft UNICODE map

        //* /API/SAMPLES Linear Strip Test (XYLSTTST.C)
        public const int MY_MAXCPNAMELEN  = 17;


        // -----------------------------------------------------------------------------------
        // ENUMS
        // ---------
        public enum MODULEID : int
        {
            /// <summary>
            /// RECERR codes fall in bands that begin at these numbers: IMF_READ_ERR equals
            /// MODULEID_IMF at 512 and IMG_SETTING_ERR equals MODULEID_IMG at 768. A code can be
            /// placed by taking the highest MODULEID not above it, so IMG_SIZE_ERR 781 falls in the
            /// band starting at 768, below MODULEID_MGR 1024.
            /// </summary>
            MODULEID_ASN = 3712,
            MODULEID_FRX = 3584,
            MODULEID_MTX = 3456,
            MODULEID_BAR2D = 3328,
            MODULEID_MAT = 3200,
            MODULEID_BRA = 3072,
            MODULEID_TXT = 2688,
            MODULEID_TMP = 2560,
            MODULEID_SPL = 2304,
            MODULEID_RER = 2288,
            MODULEID_HNR = 2176,
            MODULEID_OMR = 2048,
            MODULEID_DOT = 1920,
            MODULEID_BAR = 1792,
            MODULEID_MOR = 1280,
            MODULEID_MGR = 1024,
            MODULEID_IMG = 768,
            MODULEID_IMF = 512,
            MODULEID_RSD = 256,
            MODULEID_API = 192,
            MODULEID_CHR = 128,
            MODULEID_MEM = 64,
            MODULEID_FILE = 2,
        }

        public enum MODULES : int
        {
            /// <summary>
            /// Values run from 0 to 23 with no gaps, and INFO_SIZE, 24, equals that count, so it
            /// can size an array indexed by the other members; these indexes are unrelated to the
            /// MODULEID numbers.
            /// </summary>
            INFO_SIZE = 24,
            INFO_ASN = 23,
            INFO_PLUS3W = 22,
            INFO_FRX = 21,
            INFO_PLUS2W = 20,
            INFO_BAR2D = 19,
            INFO_MAT = 18,
            INFO_MTX = 17,
            INFO_MGR = 16,
            INFO_BRA = 15,
            INFO_RER = 14,
            INFO_RSD = 13,
            INFO_SPL = 12,
            INFO_TXT = 11,
            INFO_TMP = 10,
            INFO_CHR = 9,
            INFO_IMF = 8,
            INFO_IMG = 7,
            INFO_DCM = 6,
            INFO_HNR = 5,
            INFO_OMR = 4,
            INFO_BAR = 3,
            INFO_DOT = 2,
            INFO_MOR = 1,
            INFO_API = 0,
        }

        // structures with constant sizes
        // sizeof(MODULEINFO)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct MODULEINFO
        {
            /// <summary>
            /// Two ints, 8 bytes with no padding. The int argument is ignored; like the other
            /// constructors taking an unused int in this class except LETTER's, it just zeroes
            /// every field, which matches default(MODULEINFO).
            /// </summary>
            public int Version;         // 4 bytes
            public int InitError;       // 4 bytes

            public MODULEINFO(int unused)
            {
                Version = 0;
                InitError = 0;
            }
        }

        // byte align
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct RECT
        {
            /// <summary>
            /// Four ints in left, top, right, bottom order, 16 bytes; RECT(0) and default(RECT)
            /// both give all zeros.
            /// </summary>
            public int left;
            public int top;
            public int right;
            public int bottom;

            public RECT(int unused)
            {
                left = 0;
                top = 0;
                right = 0;
                bottom = 0;
            }
        }
        
        // dll event constants used by PROGRESSMONITOR
        public enum PROCESSID : int
        {
            /// <summary>
            /// PROGRESSMONITOR.ProcessId is read straight from the engine's first int and cast to
            /// this enum, so a value outside 0 to 11 still yields a PROCESSID, just an unnamed one.
            /// </summary>
            PID_SCANNER_WARMUP=11,
            PID_RECOGNITION3=10,
            PID_CONVERTIMG=9, 
            PID_WRITEFOUTDOC=8,
            PID_READRDF=7,
            PID_SPELLING=6,
            PID_RECOGNITION2=5,    
            PID_RECOGNITION1=4,
            PID_DECOMPOSITION=3,
            PID_IMGPREPROCESS=2, 
            PID_IMGSAVE=1, 
            PID_IMGINPUT=0,  
        }
        
        // defined in xcusr?.h
        public delegate int PROGMON_CB(ref PROGRESSMONITOR progressMonitor);

        public delegate int ONETOUCH_CB(int bMore);

        // byte align
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct PROGRESSMONITOR
        {
            /// <summary>
            /// Copies a native progress record field by field from fixed byte offsets rather than
            /// by marshaling: ProcessId at 0, Percent at 4, iChrNumber at 8, iChrRejected at 12,
            /// ObjectSize at 16, and a content address read as a 32-bit int at 20. The offsets are
            /// hard-coded, so they must change if the native record's layout changes; this struct's
            /// Pack attribute and field order play no part in the read.
            /// </summary>
            internal unsafe PROGRESSMONITOR( tagPROGRESSMONITOR *pm )
            {
                this.ProcessId    = (PROCESSID)( *(( int *)pm ) );      
                this.Percent      = *(int *)( (byte*)pm + 4 );
                this.iChrNumber   = *(int *)( (byte*)pm + 8 );
                this.iChrRejected = *(int *)( (byte*)pm + 12 );
                this.ObjectSize   = *(int *)( (byte*)pm + 16 );
                this.ObjectContent = null;

                // Content is copied only when the size is positive and the address at offset 20 is
                // non-zero; otherwise ObjectContent stays null, so consumers must test for null
                // rather than an empty array. For example ObjectSize 12 with a non-zero address
                // gives a new 12-byte array holding a copy of the engine's bytes, which stays
                // valid after the native record is gone.
                if( (this.ObjectSize > 0) && ( *(int *)( (byte*)pm + 20 ) != 0 ) )
                {
                    byte[] bytes = new byte[this.ObjectSize];
                    bytes.Initialize ();
                    this.ObjectContent = bytes ;

                    IntPtr ptr;
                    // The 32-bit address is widened into an IntPtr, and Marshal.Copy reads
                    // ObjectSize bytes from it, taking the count again from offset 16.
                    ptr = new IntPtr (*(int *)( (byte*)pm + 20 ));
                    Marshal.Copy (ptr, this.ObjectContent, 0, *(int *)( (byte*)pm + 16 ));
                }
            }

            /// <summary>
            /// PID_IMGINPUT is the 0 member, so this constructor gives the same values as
            /// default(PROGRESSMONITOR).
            /// </summary>
            public PROGRESSMONITOR(int unused)
            {
                this.ProcessId    = PROCESSID.PID_IMGINPUT;
                this.Percent      = 0;
                this.iChrNumber   = 0;
                this.iChrRejected = 0;
                this.ObjectSize   = 0;
                this.ObjectContent = null;
            }

            /// <summary>
            /// Because ObjectContent is a managed array reference, this struct is not blittable and
            /// its declared layout does not mirror the native record; the offset reads in the
            /// internal constructor are what connect the two.
            /// </summary>
            public PROCESSID ProcessId;         // 4bytes
            public int Percent;                 // 4bytes
            public int iChrNumber;              // 4bytes
            public int iChrRejected;            // 4bytes
            public int ObjectSize;              // 4bytes
            public byte[] ObjectContent;        // 4bytes 
        }

        // byte align
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct SIZE
        {
            /// <summary>
            /// Two ints, 8 bytes; IMG_INFO embeds it twice, once as Size and once as DPI.
            /// </summary>
            public int cx;
            public int cy;

            public SIZE(int unused)
            {
                cx = 0;
                cy = 0;
            }
        }

        // byte align
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct IMG_INFO 
        {
            /// <summary>
            /// Under Pack = 2 the fields add up with no gaps, 8 + 8 + 4 + 2 = 22 bytes, and 22 is
            /// already a multiple of 2; with default packing the 4-byte alignment would round the
            /// size up to 24.
            /// </summary>
            public SIZE Size;                   // 8 bytes
            public SIZE DPI;                    // 8 bytes
            public uint BytesPerLine;           // 4 bytes
            public ushort BitsPerPixel;         // 2 bytes

            public IMG_INFO(int unused)
            {
                Size.cx = 0;
                Size.cy = 0;
                DPI.cx = 0;
                DPI.cy = 0;
                BytesPerLine = 0;
                BitsPerPixel = 0;
            }
        }

        // bitmaps and images handling 
        public enum IMG_SOURCE : int
        {
            /// <summary>
            /// SRC_SCANNER is 0, so default(IMG_SOURCE) and any unset field of this type select the
            /// scanner.
            /// </summary>
            SRC_MEMORY=2,
            SRC_FILE=1,
            SRC_SCANNER=0,
        }

        // RECIMGSTRUCT manager routines image access methods
        public enum IMG_STRETCHMODE 
        {
            /// <summary>
            /// No underlying type is written, but int is the C# default for enums, so it is still 4
            /// bytes like the others.
            /// </summary>
            STRETCH_AVG = 3,
            STRETCH_AND = 2,
            STRETCH_OR = 1,
            STRETCH_DELETE = 0
        }

        public enum IMG_CONVERSION : int
        {
             /// <summary>
             /// CNV_AUTO is 0 and is therefore the default; RecSetImgConvMode and
             /// RecSetImgBinarizationMode both take this enum.
             /// </summary>
             CNV_GRAY=4,
             CNV_GLOBAL=3,
             CNV_NO=2,
             CNV_SET=1,
             CNV_AUTO=0,
        }
        public enum IMG_DECOMP : int
        {
             DCM_FAST=3,
             DCM_STANDARD=2,
             DCM_LEGACY=1,
             DCM_AUTO=0,
        }
        public enum IMG_DESKEW : int
        {
             /// <summary>
             /// DSK_AUTO is 0 here, while in IMG_INVERT below 0 is INV_NO, so a zero-initialized
             /// value means automatic in one enum and off in the other.
             /// </summary>
             DSK_SET=2,
             DSK_NO=1,
             DSK_AUTO=0,
        }
        public enum IMG_INVERT : int
        {
            INV_AUTO=2,
            INV_YES=1,
            INV_NO=0,
        }
        public enum IMG_LINEORDER : int
        {
            BOTTOM_UP =1,
            TOP_DOWN=0,
        }
        public enum IMG_PADDING : int
        {
            /// <summary>
            /// No member is 0, so default(IMG_PADDING) is an unnamed value; the named values 1, 2
            /// and 4 equal the byte sizes of a byte, a 16-bit word and a 32-bit doubleword.
            /// </summary>
            PAD_DWORDBOUNDARY=4,
            PAD_WORDBOUNDARY=2,
            PAD_BYTEBOUNDARY=1
        }

        public enum IMG_RESENH : int
        {
            /// <summary>
            /// RE_NO is 0, so an unset value turns resolution enhancement off, while RE_AUTO needs
            /// the explicit value 2.
            /// </summary>
            RE_AUTO=2,
            RE_YES=1,
            RE_NO=0,
        }

        public enum IMG_RGBORDER : int
        {
            COLOR_BGR=1,
            COLOR_RGB=0,
        }

        public enum IMG_ROTATE : int
        {
            /// <summary>
            /// Each flipped member is its plain rotation with the 0x80 bit set: ROT_LEFT 4 becomes
            /// ROT_LEFT_FLIPPED 0x84 (132), and ROT_NO 1 becomes ROT_FLIPPED 0x81 (129). ROT_AUTO,
            /// 0, has no flipped twin.
            /// </summary>
            ROT_LEFT_FLIPPED=0x84,
            ROT_DOWN_FLIPPED =0x83,
            ROT_RIGHT_FLIPPED=0x82,
            ROT_FLIPPED=0x81,
            ROT_LEFT =4,
            ROT_DOWN=3,
            ROT_RIGHT=2,
            ROT_NO=1,
            ROT_AUTO=0,
        }

        // stands for images access and storing methods and it's constant structures
        public enum IMF_FORMAT : int
        {
            /// <summary>
            /// Members run from 0 to 25 with no gaps, and FF_SIZE, 26, is their count; RecSaveImg
            /// sends the chosen value as an int.
            /// </summary>
            FF_SIZE=26,
            FF_TIFJPGNEW=25,
            FF_PDF=24,
            FF_MAX_MIN=23,
            FF_MAX_GOOD=22,
            FF_MAX_LOSLESS=21,
            FF_GIF=20,
            FF_XIFF=19,
            FF_PNG=18,
            FF_PDA=17,
            FF_JPG_MIN=16,
            FF_JPG_GOOD=15,
            FF_JPG_LOSLESS=14, 
            FF_AWD=13, 
            FF_BMP_RLE4=12, 
            FF_BMP_RLE8=11, 
            FF_BMP_NO=10, 
            FF_SIM=9, 
            FF_DCX=8, 
            FF_PCX=7, 
            FF_TIFLZW=6, 
            FF_TIFG4=5, 
            FF_TIFG32=4, 
            FF_TIFG31=3, 
            FF_TIFHU=2, 
            FF_TIFPB=1, 
            FF_TIFNO=0,
        }
        
        /// <summary>
        /// The opinion is passed by ref so the callback can write a CHECKWORDRETURNCODE back; the
        /// uint return value is separate from that opinion. ZONE.chk_fn holds a delegate of this
        /// type.
        /// </summary>
        public delegate uint CHECKWORD_CB ( int nZone, string pTobechecked, ref CHECKWORDRETURNCODE pOpinion );

        public enum CHECKWORDRETURNCODE : int
        {
            /// <summary>
            /// Values rise from CW_IMPOSSIBLE 0 to CW_SURE 4, so an opinion left at zero reads as
            /// CW_IMPOSSIBLE.
            /// </summary>
            CW_SURE=4,
            CW_POSSIBLE=3,
            CW_UNRESOLVED=2,
            CW_UNLIKELY=1,
            CW_IMPOSSIBLE=0,
        }
        //* for definition of the zones
        // sizeof(ZONE)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct ZONE
        {
            /// <summary>
            /// In a 32-bit process under Pack = 2 the fields sit at rect 0, seq 16, fm 20, rm 24,
            /// filter 28, type 32, reserved 33, userdata 34, chk_control 38, chk_fn 42 and chk_sect
            /// 46 to 62, so the size rounds to 64 bytes. In a 64-bit process chk_fn takes 8 bytes
            /// and chk_sect starts at 50. The delegate and the inline array make the struct
            /// non-blittable, so it has to be marshaled rather than pinned.
            /// </summary>
            public RECT rect;
            public int seq;                                             // it's an identifier of this zone, unique within zones on concrete page
            public FILLINGMETHOD fm;                                    // recognitions subsystem selection (OmniFont,OMR,BarCode etc..)
            public RECOGNITIONMODULE rm;                                // recognitions subsystem selection (OmniFont 3 way,OmniFont 2way, MAT  etc..)
            public CHR_FILTER filter;
            public byte type;                                           // zone type, may be default or user defined, but should be known for proper processing of the zone
            public byte reserved;
            public uint userdata;                                       // Available for user value 
            public uint chk_control;                                    /* MY_CHK_xxx parameters for check-word algorithm */
            public CHECKWORD_CB chk_fn;                                 /* callback function to check word */
            /// <summary>
            /// SizeConst MY_MAXSECTNAMELEN makes the marshaler lay out exactly 17 inline bytes, so
            /// the struct size follows that constant.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = MY_MAXSECTNAMELEN)]
            public byte[] chk_sect;                                     /* neighborhood dictionary filename or section in UD   */
        }

        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct HNR_BOXDATA
        {
            /// <summary>
            /// Three ints, 12 bytes; HNR_BOXDATA(0) and default(HNR_BOXDATA) are the same.
            /// </summary>
            public int box_height;
            public int box_width;
            public int box_space;

            public HNR_BOXDATA(int unused)
            {
                box_height = 0;
                box_width = 0;
                box_space = 0;
            }
        }

        public enum BAR_ENA : int
        {
            /// <summary>
            /// In BAR_ENA, CHR_ENA and LANG_ENA the disabled value is 0.
            /// </summary>
            BAR_ENABLED=1,
            BAR_DISABLED=0,
        }

        public enum CHR_ENA : int
        {
            CHR_ENABLED=1,
            CHR_DISABLED=0,
        }

        public enum RMTRADEOFF : int
        {
            /// <summary>
            /// TO_ACCURATE is 0, so an unset trade-off means accurate, and faster modes need
            /// explicit values.
            /// </summary>
            TO_FAST=2,
            TO_BALANCED=1,
            TO_ACCURATE=0,
        }

        public enum LANG_ENA : int
        {
            /// <summary>
            /// LANG_DISABLED is 0, so a freshly allocated LANG_ENA[] given to RecSetLanguages
            /// starts with every entry disabled until the caller sets some to LANG_ENABLED.
            /// </summary>
            LANG_ENABLED=1,
            LANG_DISABLED=0,
        }

        // byte align
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct STATISTIC
        {
            /// <summary>
            /// Nine 4-byte fields, 36 bytes with no padding; the four counts are signed int and the
            /// five times are uint.
            /// </summary>
            public int iChrNumber;
            public int iWordNumber;
            public int iChrRejected;
            public int iCorrectedWord;
            public uint iRecognitionTime;
            public uint iReadingTime;
            public uint iScanTime;
            public uint iPreprocTime;
            public uint iDecompTime;

            public STATISTIC(int unused)
            {
                iChrNumber = 0;
                iWordNumber = 0;
                iChrRejected = 0;
                iCorrectedWord = 0;
                iRecognitionTime = 0;
                iReadingTime = 0;
                iScanTime = 0;
                iPreprocTime = 0;
                iDecompTime = 0;
            }
        }

        public enum HNR_STYLE : int
        {
            /// <summary>
            /// STYLE_EURO is 0, so it is the default hand-print style.
            /// </summary>
            STYLE_US=1,
            STYLE_EURO=0,
        }

        public enum OMR_FRAME : int
        {
            /// <summary>
            /// FRAME_AUTO and SENSE_NORMAL are each 0, so an OMR frame or sensitivity left unset
            /// means automatic framing and normal sensitivity.
            /// </summary>
            FRAME_YES=2,
            FRAME_NO=1,
            FRAME_AUTO=0,
        }

        public enum OMR_SENSE : int
        {
            SENSE_LOWEST=3,
            SENSE_LOWER=2,
            SENSE_LOW=1,
            SENSE_NORMAL=0,
        }
        
        // BarCode types and constants for RecBarGetCode, RecBarSetEnabled.
        //       RecBarReadText() and other functions
        public enum BAR_TYPE : int
        {
            /// <summary>
            /// BAR_SIZE, 19, equals the number of barcode members, which run from 0 to 18 with no
            /// gaps.
            /// </summary>
            BAR_SIZE=19,  /* count of barcode types */
            BAR_93=18,
            BAR_2of5=17,
            BAR_UCC128=16,
            BAR_A2of5=15,
            BAR_POSTNET=14,
            BAR_CB_SST=13,
            BAR_CB=12,
            BAR_C128_CDT=11,
            BAR_C128=10,
            BAR_C39_FA=9,
            BAR_C39_SST=8,
            BAR_C39_CDT=7,
            BAR_C39=6,
            BAR_ITF_CDT=5,
            BAR_ITF=4,
            BAR_UPC_E=3,
            BAR_UPC_A=2,
            BAR_EAN_SUPPL=1,
            BAR_EAN=0,
        }

        // Language phrases for which the user dictionary lookup is enabled
        public enum UILANG : int
        {
            /// <summary>
            /// UIL_MAX, 24, is one past UIL_Other4. These indexes differ from LANGUAGES, so values
            /// cannot be cast between the two enums: UIL_German and LANG_GER are both 1, but
            /// UIL_Dutch is 7 while LANG_DUT is 3.
            /// </summary>
            UIL_MAX=24,
            UIL_Other4=23,
            UIL_Other3=22,
            UIL_Other2=21,
            UIL_Other1=20,
            UIL_Bulgarian=19,
            UIL_Romanian=18,
            UIL_Slovak=17,
            UIL_Greek=16,
            UIL_Turkish=15,
            UIL_Hungarian=14,
            UIL_Russian=13,
            UIL_Polish=12,
            UIL_Czech=11,
            UIL_Finnish=10,
            UIL_Norwegian=9,
            UIL_Danish=8,
            UIL_Dutch=7,
            UIL_Swedish=6,
            UIL_Portuguese=5,
            UIL_Italian=4,
            UIL_Spanish=3,
            UIL_French=2,
            UIL_German=1,
            UIL_English=0,
        }


        public enum OUTCODEPAGETYPE : int
        {
            /// <summary>
            /// CODEP_UNKNOWN is 0, which is the code page OUTPUTCONVERTERINFO(0) sets.
            /// </summary>
            INTERNAL_CP=5,
            MAC_BASED=4,
            ANSI_BASED=3,
            ASCII_BASED=2,
            SPECIFIC=1,
            CODEP_UNKNOWN=0,
        }

        public enum OUTPUTALIGNMENT : int
        {
            OUT_JUSTIFIED=3,
            OUT_CENTERED=2,
            OUT_RIGHTALIGNMENT=1,
            OUT_LEFTALIGNMENT=0,
        }

        public enum OUTPUTGRAPHICS : int
        {
            /// <summary>
            /// OUT_NONEGR is 0, but OUTDOCUMENT(0) sets RetainGraphics to OUT_BW (1), so the
            /// constructor and default(OUTDOCUMENT) differ here.
            /// </summary>
            OUT_ORIGINAL=4,
            OUT_TRUECOLOR=3,
            OUT_GRAY=2,
            OUT_BW=1,
            OUT_NONEGR=0,
        }

        public enum OUTPUTLANGUAGE : int
        {
            /// <summary>
            /// These numbers differ from LANGUAGES: OUT_English_US is 15 while LANG_ENG is 0, so a
            /// value of one enum cannot be cast to the other.
            /// </summary>
            OUT_Russian=38,
            OUT_Bulgarian=37,
            OUT_Serbo_Croatian_Cyrillic=36,
            OUT_Turkish=35,
            OUT_Swedish=34,
            OUT_Spanish_Mexican=33,
            OUT_Spanish_Castilian=32,
            OUT_Slovak=31,
            OUT_Romanian=30,
            OUT_Rhaeto_Romanic=29,
            OUT_Portuguese=28,
            OUT_Portuguese_Brazilian=27,
            OUT_Norwegian=26,
            OUT_Italian_Swiss=25,
            OUT_Italian=24,
            OUT_Icelandic=23,
            OUT_Hungarian=22,
            OUT_Greek=21,
            OUT_German_Swiss=20,
            OUT_German=19,
            OUT_French_Swiss=18,
            OUT_French_Canadian=17,
            OUT_Finnish=16,
            OUT_English_US=15,
            OUT_English_UK=14,
            OUT_English_Australian=13,
            OUT_Dutch_Belgian=12,
            OUT_Dutch=11,
            OUT_Danish=10,
            OUT_Czech=9,
            OUT_Croato_Serbian_Latin=8,
            OUT_Catalan=7,
            OUT_Bahasa=6,
            OUT_Polish=5,
            OUT_Norwegian_Nynorsk=4,
            OUT_French_Belgian=3,
            OUT_French=2,
            OUT_Albanian=1,
            OUT_No_Language=0,
        }

        public enum OUTPUTLINESPACE : int
        {
            /// <summary>
            /// OUT_HALF is 0, so default(OUTPARAGRAPH) gives half spacing, while OUTPARAGRAPH(0)
            /// sets OUT_ONE (1).
            /// </summary>
            OUT_DOUBLE=3,
            OUT_ONEANDHALF=2,
            OUT_ONE=1,
            OUT_HALF=0,
        }

        public enum OUTPUTPAPERORIENTATION : int
        {
            OUT_LANDSCAPE=1,
            OUT_PORTRAIT=0,
        }

        public enum OUTPUTPAPERSIZE : int
        {
            /// <summary>
            /// OUT_A4 is 0 and is therefore the default; A0 to A3 take the values 1 to 4 in the
            /// order A0 1, A1 2, A2 3, A3 4, then OUT_A5 continues at 5.
            /// </summary>
            OUT_FROMIMAGEMAX=19,
            OUT_EXECUTIVE=18,
            OUT_LEGAL=17,
            OUT_LETTER=16,
            OUT_B7=15,
            OUT_B6=14,
            OUT_B5=13,
            OUT_B4=12,
            OUT_B3=11,
            OUT_B2=10,
            OUT_B1=9,
            OUT_B0=8,
            OUT_A7=7,
            OUT_A6=6,
            OUT_A5=5,
            OUT_A3=4, 
            OUT_A2=3, 
            OUT_A1=2, 
            OUT_A0=1, 
            OUT_A4=0,
        }

        public enum OUTPUTSWITCH : int
        {
            /// <summary>
            /// OUT_NONE is 0, while the OUTDOCUMENT, OUTPARAGRAPH and OUTCHARACTER constructors set
            /// every switch field to OUT_AUTO (1), so new X(0) and default(X) differ in each switch
            /// field.
            /// </summary>
            OUT_PREDEFINED=2,
            OUT_AUTO=1,
            OUT_NONE=0,
        }

        public enum OUTPUTTABLEMETHOD : int
        {
            /// <summary>
            /// OUT_TABLEUSETABS is 0, the value OUTDOCUMENT(0) also sets.
            /// </summary>
            OUT_TABLEUSECELLS=1,
            OUT_TABLEUSETABS=0,
        }
        
        public enum OUTPUTTXTTYPE : int
        {
            /// <summary>
            /// PLAIN is 0, the type OUTPUTCONVERTERINFO(0) sets.
            /// </summary>
            _UNKNOWN=4,
            _TABLE=3,
            TRUEWP=2,
            WP=1,
            PLAIN=0,
        }
        
        // OUTDOCUMENT, OUTMARK, OUTPARAGRAPH, OUTCHARACTER, OUTPUTCONVERTERINFO are of constant size
        // sizeof(OUTPUTCONVERTERINFO)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct OUTPUTCONVERTERINFO
        {
            /// <summary>
            /// The four IntPtr fields are raw addresses that the struct does not own or free. The
            /// // 4 sizes hold only in a 32-bit process, where the struct is 24 bytes; in a 64-bit
            /// process each IntPtr is 8 bytes and the struct is 40.
            /// </summary>
            public IntPtr Name;                                     // 4
            public IntPtr DLL;                                      // 4
            public IntPtr Ext;                                      // 4
            public IntPtr Command;                                  // 4 
            public OUTPUTTXTTYPE Type;                              // 4
            public OUTCODEPAGETYPE CodePage;                        // 4

            public OUTPUTCONVERTERINFO(int unused)
            {
                Name = IntPtr.Zero;
                DLL = IntPtr.Zero;
                Ext = IntPtr.Zero;
                Command = IntPtr.Zero;
                Type = OUTPUTTXTTYPE.PLAIN;
                CodePage = OUTCODEPAGETYPE.CODEP_UNKNOWN;
            }
        }

        // sizeof(OUTDOCUMENT)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct OUTDOCUMENT
        {
            /// <summary>
            /// Eight 4-byte fields, then the 16-byte nMargins RECT, then two more ints: 32 + 16 + 8
            /// = 56 bytes. With no pointers inside, the size is the same in 32- and 64-bit
            /// processes.
            /// </summary>
            public OUTPUTSWITCH PaperSize;
            public OUTPUTPAPERSIZE nPaperSize;
            public OUTPUTPAPERORIENTATION nOrientation;
            public OUTPUTSWITCH Language;
            public OUTPUTLANGUAGE nLanguage;
            public OUTPUTGRAPHICS RetainGraphics; 
            public int TextInBoxes; 
            public OUTPUTSWITCH Margins;
            public RECT nMargins;
            public int RetainPageBreaks; 
            public OUTPUTTABLEMETHOD TableMethod;

            public OUTDOCUMENT(int unused)
            {
                PaperSize = OUTPUTSWITCH.OUT_AUTO;
                nPaperSize = OUTPUTPAPERSIZE.OUT_A4;
                nOrientation = OUTPUTPAPERORIENTATION.OUT_PORTRAIT;
                Language = OUTPUTSWITCH.OUT_AUTO;
                nLanguage = OUTPUTLANGUAGE.OUT_English_US;
                RetainGraphics = OUTPUTGRAPHICS.OUT_BW;
                TextInBoxes = 0;
                Margins = OUTPUTSWITCH.OUT_AUTO;
                nMargins.left = 0;
                nMargins.top = 0;
                nMargins.right = 0;
                nMargins.bottom = 0;
                RetainPageBreaks = 0;
                TableMethod = OUTPUTTABLEMETHOD.OUT_TABLEUSETABS;
            }
        }

        // sizeof(OUTMARK)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct OUTMARK
        {
            /// <summary>
            /// Four one-byte colour fields fill offsets 0 to 3, so the fifteen IntPtr separators
            /// start at offset 4: 4 + 15 × 4 = 64 bytes in a 32-bit process and 4 + 15 × 8 = 124 in
            /// a 64-bit one.
            /// </summary>
            public byte Col_SuspCharacter; 
            public byte Col_RejectionSymbol;
            public byte Col_MissingSymbol; 
            public byte Col_SuspWord;
            public IntPtr Sep_Before_SuspCharacter; 
            public IntPtr Sep_Before_RejectionSymbol;
            public IntPtr Sep_Before_MissingSymbol; 
            public IntPtr Sep_Startof_SuspWord;
            public IntPtr Sep_Endof_SuspWord;
            public IntPtr Sep_Startof_Line; 
            public IntPtr Sep_Endof_Line; 
            public IntPtr Sep_Startof_TableRow;
            public IntPtr Sep_Endof_TableRow; 
            public IntPtr Sep_Startof_Para; 
            public IntPtr Sep_Endof_Para; 
            public IntPtr Sep_Startof_Zone;
            public IntPtr Sep_Endof_Zone; 
            public IntPtr Sep_Startof_Page;
            public IntPtr Sep_Endof_Page;

            public OUTMARK(int unused)
            {
                Col_SuspCharacter = 0;
                Col_RejectionSymbol = 0;
                Col_MissingSymbol = 0;
                Col_SuspWord = 0;
                Sep_Before_SuspCharacter = IntPtr.Zero;
                Sep_Before_RejectionSymbol = IntPtr.Zero;
                Sep_Before_MissingSymbol = IntPtr.Zero;
                Sep_Startof_SuspWord = IntPtr.Zero;
                Sep_Endof_SuspWord = IntPtr.Zero;
                Sep_Startof_Line = IntPtr.Zero;
                Sep_Endof_Line = IntPtr.Zero;
                Sep_Startof_TableRow = IntPtr.Zero;
                Sep_Endof_TableRow = IntPtr.Zero;
                Sep_Startof_Para = IntPtr.Zero;
                Sep_Endof_Para = IntPtr.Zero;
                Sep_Startof_Zone = IntPtr.Zero;
                Sep_Endof_Zone = IntPtr.Zero;
                Sep_Startof_Page = IntPtr.Zero;
                Sep_Endof_Page = IntPtr.Zero;
            }
        }

        // sizeof(OUTPARAGRAPH)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct OUTPARAGRAPH
        {
            /// <summary>
            /// Eight ints, 32 bytes, in pairs of an OUTPUTSWITCH followed by the value it governs.
            /// </summary>
            public OUTPUTSWITCH SpaceBefore;
            public int nSpaceBefore;
            public OUTPUTSWITCH ParagraphIndent; 
            public int nFirstLineIndent; 
            public OUTPUTSWITCH LineSpacing; 
            public OUTPUTLINESPACE nLineSpacing;
            public OUTPUTSWITCH Alignment;
            public OUTPUTALIGNMENT nAlignment;

            public OUTPARAGRAPH(int unused)
            {
                SpaceBefore = OUTPUTSWITCH.OUT_AUTO;
                nSpaceBefore = 0;
                ParagraphIndent = OUTPUTSWITCH.OUT_AUTO;
                nFirstLineIndent = 0;
                LineSpacing = OUTPUTSWITCH.OUT_AUTO;
                nLineSpacing = OUTPUTLINESPACE.OUT_ONE;
                Alignment = OUTPUTSWITCH.OUT_AUTO;
                nAlignment = OUTPUTALIGNMENT.OUT_LEFTALIGNMENT;
            }
        }

        // sizeof(OUTCHARACTER)
        [StructLayout(LayoutKind.Sequential, Pack = 2)]
        public struct OUTCHARACTER
        {
            /// <summary>
            /// One int, five IntPtr font names, then four ints: 4 + 20 + 16 = 40 bytes in a 32-bit
            /// process and 4 + 40 + 16 = 60 in a 64-bit one; the Retain fields are 4-byte ints
            /// rather than bools.
            /// </summary>
            public OUTPUTSWITCH OutputFont;
            public IntPtr FontName0;
            public IntPtr FontName1;
            public IntPtr FontName2;
            public IntPtr FontName3;
            public IntPtr FontName4;
            public int nCharacterSize; 
            public int RetainBold;
            public int RetainItalic; 
            public int RetainUnderline;

            public OUTCHARACTER(int unused)
            {
                OutputFont = OUTPUTSWITCH.OUT_AUTO;
                FontName0 = IntPtr.Zero;
                FontName1 = IntPtr.Zero;
                FontName2 = IntPtr.Zero;
                FontName3 = IntPtr.Zero;
                FontName4 = IntPtr.Zero;
                nCharacterSize = 0;
                RetainBold = 0;
                RetainItalic = 0;
                RetainUnderline = 0;
            }
        }
        

        // Predefined Filling methods
        // set some of these methods for the CHRFILLMETHOD structure
        public enum FILLINGMETHOD : int
        {
            /// <summary>
            /// Members run from 0 to 15 and FM_SIZE, 16, is their count; ZONE.fm and
            /// RecSetDefaultFillingMethod use this enum.
            /// </summary>
            FM_SIZE         =16,  /* internal for bound checks */
            FM_NO_OCR       =15,  /* FM_PICTURE or "zone is set for pictures and saved text (in original or the specified format) */
            FM_ASIAN        =14,  /* set for Chinese, Japanese and Korean */
            FM_DASHDIGIT    =13,  /* set for dash dot digits */
            FM_DOTDIGIT     =12,  /* set for digital dot hi-speed digits */
            FM_BARCODE2D    =11,  /* 2 dimensional symbols like PDF417, UPS Maxicode, Datamatrix, QR */
            FM_MICR         =10,  /* check printed digits and symbols */
            FM_OCRB         =9,  /* OCR-B font */
            FM_OCRA         =8,   /* OCR-A font */
            FM_DRAFTDOT24   =7,  /* draft line printer dot matrix 24 pin */
            FM_BRAILLE      =6,  /* blind characters */
            FM_HANDPRINT    =5,  /* hand-printed all capital letters */
            FM_OMR          =4,  /* checks fill text and marks */
            FM_BARCODE      =3,  /* barcode symbols */
            FM_DRAFTDOT9    =2,  /* dot-matrix printing */
            FM_OMNIFONT     =1,  /* omnifont method works within 4-72 pixels */
            FM_DEFAULT      =0,  /* method is set according to text size */
        }
        
        //* Predefined character filters 
        // sets the filling methods of chracters. This is same for OmniFont only
        public enum CHR_FILTER : int
        {
            /// <summary>
            /// The character classes are the bits 1, 2, 4, 8, 16 and 32, so any combination is at
            /// most 63 and FILTER_SIZE, 64, lies above every mask. FILTER_DIGIT |
            /// FILTER_PUNCTUATION is 9, which has no name but is still a valid CHR_FILTER value.
            /// </summary>
            FILTER_SIZE         =64, /* internal for bound checks */
            FILTER_NUMBERS      =33, /* FILTER_DIGIT | FILTER_PLUS */
            FILTER_ALPHA        = 6, /* FILTER_LOWERCASE | FILTER_UPPERCASE */
            FILTER_ALL          =31, /* FILTER_DIGIT | FILTER_UPPERCASE | FILTER_LOWERCASE | FILTER_PUNCTUATION | FILTER_MISCELLANEOUS */
            FILTER_PLUS         =32, /* +-, never identified as FILTER_ALPHA */
            FILTER_MISCELLANEOUS=16, /* math signs, currency, check marks etc. */
            FILTER_PUNCTUATION  = 8, /* . , ; ! ? : - '*' #()[]@\/%&\"' 
                                         the quote doesn't follow neighborhood filling method, 
                                         the comma & dot depend on numbers only this definition */
            FILTER_LOWERCASE    = 4, /* small caps */
            FILTER_UPPERCASE    = 2, /* capital caps */
            FILTER_DIGIT        = 1, /* digit */
            FILTER_DEFAULT      = 0, /* prohibits any filtering and stops all control over recognition engine. 
                                        FILLING_OMNIFONT will be applied! */
        }
        
        public enum OUTPUTLEVEL : int
        {
            RFC=3,
            DROPFORMAT=2,
            PARTFORMAT=1,
            FULLFORMAT=0,
        }

        // The letter has an attribute space associated with it
        // which specifies the proportional space between this
        // letter and the next (=0 for monospaced text)
        // since width + space = max possible inter-symbol space in the line 

        // so, attributes div and mod  are considered as unsigned shorts

        // space and spaceErr charateristics are considered as unsigned chars.
        // The attribute duplicates a part of information for line break
        // restoration. The value of the attribute for the last letter
        // in a line must be in the range space == 1, spaceErr >= 128-SPACESHIFT.
        // space == 0 must be only followed by a space
        [StructLayout(LayoutKind.Explicit, Pack = 1)]
        public struct LETTER
        {
            /// <summary>
            /// Offsets are explicit and end with lang2 at 34, so one LETTER is 36 bytes and
            /// RecPutLetters can pass an array of them as one contiguous block. history at offset
            /// 22 is a 4-byte field not on a 4-byte boundary, and code, code2 and code3 are 16-bit
            /// UTF-16 units.
            /// </summary>
            [FieldOffset(0)] public ushort left;            //  2  

            [FieldOffset(2)] public ushort top;             //  2

            [FieldOffset(4)] public ushort width;           //  2

            [FieldOffset(6)] public ushort height;          //  2

            [FieldOffset(8)] public short base1;            //  2 */

            /* The space and spaceErr in fact are the bytes of a 16-bit signed word */
            [FieldOffset(10)] public byte space;            //  1

            /// <summary>
            /// space is the lower-address byte and spaceErr the next one, so on a little-endian
            /// machine the 16-bit word at offset 10 reads as space + 256 × spaceErr; space 1 with
            /// spaceErr 130 gives 33281.
            /// </summary>
            [FieldOffset(11)] public byte spaceErr;         //  1

            [FieldOffset(12)] public char code;             //  2

            [FieldOffset(14)] public char code2;            //  2

            [FieldOffset(16)] public char code3;            //  2

            [FieldOffset(18)] public ushort zone;           //  2

            [FieldOffset(20)] public ushort cellNum;        //  2

            [FieldOffset(22)] public uint history;          // 4

            [FieldOffset(26)] public byte boldness;         // 1

            [FieldOffset(27)] public byte info;             // 1

            [FieldOffset(28)] public byte err;              // 1

            [FieldOffset(29)] public byte font;             // 1

            [FieldOffset(30)] public byte fontSize;         // 1

            [FieldOffset(31)] public byte makeup;           // 1

            [FieldOffset(32)] public short lang;            // 2

            [FieldOffset(34)] public short lang2;           // 2

            /// <summary>
            /// Unlike the other zeroing constructors this one sets code, code2 and code3 to ' '
            /// (0x20), so new LETTER(0) differs from default(LETTER), whose codes are 0.
            /// </summary>
            public LETTER(int unused)
            {
                left = 0;
                top = 0;
                width = 0;
                height = 0;
                base1 = 0;
                space = 0;
                spaceErr = 0;
                code = ' ';
                code2 = ' ';
                code3 = ' ';
                zone = 0;
                cellNum = 0;
                history = 0;
                boldness = 0;
                info = 0;
                err = 0;
                font = 0;
                fontSize = 0;
                makeup = 0;
                lang = 0;
                lang2 = 0;
            }
        }
        
        /// <summary>
        /// The wrappers return plain ints, which can be cast to RECERR; an int with no member still
        /// casts, just without a name. REC_OK is 0, whereas RSD_OK is 257, inside the RSD band, so
        /// a test against REC_OK alone treats RSD_OK as a non-zero code.
        /// </summary>
        public enum RECERR : int
        {
            /// <summary>
            /// 0x7fff is 32767, above every other code and every MODULEID value.
            /// </summary>
            NOT_IMPL_ERR =0x7fff,

            MTX_INIT_ERR =3456,

            BAR2D_INIT_ERR =3328,

            MAT_INIT_ERR =3200,

            BRA_INIT_ERR =3072,

            TXT_W4WSEEKFILE_ERR =2704,
                        
            TXT_W4WFATALINTERNAL_ERR =2703, 
                        
            TXT_W4WENCRYPTEDSRC_ERR =2702, 
                        
            TXT_W4WBADOPTION_ERR =2701, 
                        
            TXT_W4WCANCELED_ERR =2700, 
                        
            TXT_W4WWARNING_ERR =2699, 
                        
            TXT_W4WTOOLARGE_ERR =2698, 
                        
            TXT_W4WWRITE2_ERR =2697, 
                        
            TXT_W4WINVDOC_ERR =2696, 
                        
            TXT_W4WMEMNOTFOUND_ERR =2695, 
                        
            TXT_W4WEXCWRITE_ERR =2694, 
                        
            TXT_W4WCREATEFILE_ERR =2693, 
                        
            TXT_W4WINVDATA_ERR =2692, 
                        
            TXT_W4WWRITE1_ERR =2691, 
                        
            TXT_W4WFILENOTFOUND2_ERR =2690, 
                        
            TXT_W4WREAD_ERR =2689, 
                        
            TXT_W4WFILENOTFOUND1_ERR =2688,
            
            TMP_INFOFULL_ERR =2576,     
    
            TMP_NOIMAGEFILE_WARN =2575,
                        
            TMP_MEM_ERR =2574,
                        
            TMP_MEMNOTFOUND_ERR =2573, 
                        
            TMP_ENDOFFILE_ERR =2572, 
                        
            TMP_DLLLOAD_ERR =2571, 
                        
            TMP_CLOSE_ERR =2570, 
                        
            TMP_WRITE_ERR =2569, 
                        
            TMP_READ_ERR =2568, 
                        
            TMP_SEEKFILE_ERR =2567, 
                        
            TMP_CREATEFILE_ERR =2566, 
                        
            TMP_FILENOTFOUND_ERR =2565, 
                        
            TMP_BADICF_ERR =2564, 
                        
            TMP_BADPARAMETER_ERR =2563, 
                        
            TMP_NOCONVERTER_ERR =2562, 
                        
            TMP_NOMORE_WARN =2561, 
                        
            TMP_MUSTINIT_ERR =2560,

            SPL_REGEXP_SYNTAX_ERR  =2320, 

            SPL_UDSECT_ERR =2319,
                        
            SPL_BADWORD_ERR =2318, 
                        
            SPL_NOTFOUND_ERR =2317, 
                        
            SPL_DUPWORD_ERR =2316, 
                        
            SPL_INTERNAL_ERR =2315, 
                        
            SPL_NOMORE_WARN =2314, 
                        
            SPL_HANDLE_ERR =2313, 
                        
            SPL_LANG_ERR =2312, 
                        
            SPL_CLOSE_ERR =2311, 
                        
            SPL_INIT_ERR =2310, 
                        
            SPL_BADFILEFORMAT_ERR =2309, 
                        
            SPL_FWRITE_ERR =2308, 
                        
            SPL_FREAD_ERR =2307, 
                        
            SPL_FOPEN_ERR =2306, 
                        
            SPL_NOINIT_ERR =2305, 
                        
            SPL_MEMORY_ERR =2304,

            RER_SPECFILE_NOTFOUND_ERR =2292,

            RER_NOTSUPPORTED_CHARSET_ERR =2291,

            RER_NOCHARSET_SET_ERR =2290,

            RER_NOKNOWLEDGEFILE_ERR =2289,

            RER_INTERNAL_ERR  =2288,

            HNR_SYNTAX_WARN =2177,

            HNR_TBSCORRUPTED_ERR =2176,

            OMR_ERR =2048,

            DOT_ERR =1920,

            BAR_NOT_DEFINIT_ERR =1796,

            BAR_INVALID_CODE_ERR =1795,

            BAR_NO_CODE_ERR =1794,

            BAR_NOT_ENOUGH_MEMORY_ERR =1793,

            MOR_GPFAULT_ERR =1288,

            MOR_INTERNAL_ERR =1287,

            MOR_FILECORRUPTED_ERR =1286,

            MOR_TOOLARGE_ERR =1285,

            MOR_BCTVERSION_ERR =1284,

            MOR_BCTCORRUPTED_ERR =1283,

            MOR_BCTNOTFOUND_ERR =1282,

            MOR_DOS_ERR =1281,

            MOR_INIT_ERR =1280,

            ZONE_SIZE_ERR =1032,

            ZONE_FILE_ERR =1031,

            ZONE_EXISTING_SEQ_ERR =1030,

            ZONE_POSITION_ERR =1029,

            ZONE_NOMORE_WARN =1028,

            ZONE_NOTFOUND_ERR =1027,

            OCR_NO_MODULE_WARN =1026,

            NO_TXT_WARN =1025,

            MGR_ERR =1024,

            IMG_SIZE_ERR =781,

            IMG_NOMORE_WARN =780,

            IMG_ACCESS_ERR =779,

            IMG_BUFFEROVERFLOW_ERR =778,

            IMG_HANDLE_ERR =777,

            IMG_NOTATTACHED_ERR =776,

            IMG_BITSPERPIXEL_ERR =775,

            IMG_BITMAPADDRESS_ERR =774,

            IMG_COMPRESSED_ERR =773,

            IMG_NOTFOUND_ERR =772,

            IMG_DPI_ERR =771,

            IMG_RECT_ERR =770,

            IMG_NOTENOUGHMEMORY_ERR =769,

            IMG_SETTING_ERR =768,

            IMF_FAXVIEWMISS_ERR =529,

            IMF_FILENOTEMPTY_ERR =528,

            IMF_APPEND_ERR =527,

            IMF_TMPFILE_ERR =526,

            IMF_COLOR_ERR =525,

            IMF_FILEFORMAT_ERR =524,

            IMF_PAGENUM_ERR =523,

            IMF_IMGFORM_ERR =522,

            IMF_COMP_ERR =521,

            IMF_TAGMISSING_ERR =520,

            IMF_NOTSUP_ERR =519,

            IMF_MEMORY_ERR =518,

            IMF_CREATE_ERR =517,

            IMF_CLOSE_ERR =516,

            IMF_OPEN_ERR =515,

            IMF_INIT_ERR =514,

            IMF_WRITE_ERR =513,

            IMF_READ_ERR =512,

            RSD_ABORTED =358,

            RSD_USER_CANCELLED =357,

            RSD_TIMEOUT =356,

            RSD_DUPLEX_NOBACK =355,

            RSD_NOSLAVE =354,

            RSD_SCANNERFAIL =353,
                        
            RSD_SCANNERSTOP =352,
                        
            RSD_SCANNERBUSY =351,
                        
            RSD_NOTRESERVED =350,
                        
            RSD_RESERVED =349,
                        
            RSD_COVEROPEN =348,
                        
            RSD_PAPERJAM =347,
                        
            RSD_NOPAPER =346,
                        
            RSD_NOTREADY =345,
                        
            RSD_NOTCONNECTED =344,
                        
            RSD_NOTCAPABLE =343,
                        
            RSD_TRUNCATED =342,
                        
            RSD_BADIMAGELENGTH =341,
                        
            RSD_BADIMAGEWIDTH =340,
                        
            RSD_NOIMAGE =339,
                        
            RSD_LINE_TOO_WIDE =338,
                        
            RSD_BADPARAMCOMBO =337,
                        
            RSD_SCSIID =336,
                        
            RSD_SWIRQLEVEL =335,
                        
            RSD_HWIRQLEVEL =334,
                        
            RSD_DMACHANNEL =333,
                        
            RSD_PORTADDRESS =332,
                        
            RSD_MEMORYADDRESS =331,
                        
            RSD_BADTRANSFER =330,
                        
            RSD_CONFIGURATIONID =329,
                        
            RSD_BADINDICATION =328,
                        
            RSD_BADFILETYPE =327,
                        
            RSD_BADCOMPRESSION =326,
                        
            RSD_BADHALFTONE =325,
                        
            RSD_BADLAMPCOLOR =324,
                        
            RSD_BADCOLORINTERP =323,
                        
            RSD_BADIMAGEINTERP =322,
                        
            RSD_BADCONTRAST =321,
                        
            RSD_BADBRIGHTNESS =320,
                        
            RSD_BADDUPLEX =319,
                        
            RSD_BADORIENTATION =318,
                        
            RSD_BADPAPERSIZE =317,
                        
            RSD_BADMARGIN =316,
                        
            RSD_BADRESOLUTION =315,
                        
            RSD_BADPAPERSOURCE =314,
                        
            RSD_BADSTARTMODE =313,
                        
            RSD_BADADFCOMMAND =312,
                        
            RSD_PARAMVALUE =311,
                        
            RSD_PARAMID =310,
                        
            RSD_BADHANDLE =309,
                        
            RSD_NOCARD =308,
                        
            RSD_DRIVERFAIL =307,
                        
            RSD_BADVERSION =306,
                        
            RSD_NODRIVER =305,
                        
            RSD_NOTLOADED =304,
                        
            RSD_NOTOPENED =303,
                        
            RSD_NOMULTITASK =302,
                        
            RSD_DLL_GETPROC =301,
                        
            RSD_DLL_NOTLOADED =300,
                        
            RSD_DLL_WINVER =299,
                        
            RSD_DLL_UNKNOWN =298,
                        
            RSD_DLL_FORMAT =297,
                        
            RSD_DLL_NOMEMORY =296,
                        
            RSD_DLL_NOFILE =295,
                        
            RSD_NOMESSAGE =294,
                        
            RSD_NOMSGFILE =293,
                        
            RSD_FILECORRUPTED =292,
                        
            RSD_CLOSEFAIL =291,
                        
            RSD_WRITEFAIL =290,
                        
            RSD_READFAIL =289,
                        
            RSD_READONLY =288,
                        
            RSD_CREATEFAIL =287,
                        
            RSD_NOFILE =286,
                        
            RSD_NOADAPTERMEMORY =285,
                        
            RSD_DMARESERVED =284,
                        
            RSD_DMANOTSUPP =283,
                        
            RSD_DMADISUNDER =282,
                        
            RSD_DMADISOVER =281,
                        
            RSD_DMACH =280,
                        
            RSD_DMACOPYOUT =279,
                        
            RSD_DMABUFID =278,
                        
            RSD_DMATOOMANY =277,
                        
            RSD_DMANOTLOCKED =276,
                        
            RSD_DMAREGION =275,
                        
            RSD_DMABUFINUSE =274,
                        
            RSD_DMALARGE =273,
                        
            RSD_DMANOBUF =272,
                        
            RSD_DMALOCKFAIL =271,
                        
            RSD_DMABOUNDARY =270,
                        
            RSD_DMANOTCONT =269,
                        
            RSD_DMAFIRST =268,
                        
            RSD_EMMFAIL =267,
                        
            RSD_NOEMM =266,
                        
            RSD_DOSMEMORYFRAGM =265,
                        
            RSD_NODOSMEMORY =264,
                        
            RSD_MEMORYFAIL =263,
                        
            RSD_NOMEMORY =262,
                        
            RSD_CORRUPTED =261,
                        
            RSD_ACCESS =260,
                        
            RSD_NA =259,
                        
            RSD_FAIL =258,
                        
            RSD_OK =257,
                        
            RSD_ERROR =256,

            API_TIMEOUT_ERR =214,

            API_EVALDATE_EXPIRED_ERR =213,

            API_BUSY_ERR =212,

            API_PARAMETER_ERR =211,

            API_KEYCODE_ERR =210,

            API_HARDLOCK_ERR =209,

            API_STS_ERR =208,

            API_STS_SYNTAX_ERR =207,

            API_PLATFORM_ERR =206,

            API_GPFAULT_ERR =205,

            API_ERROR_ERR =204,

            API_NOT_AVAILABLE_ERR =203,

            API_MODULEINIT_ERR =202,

            API_MODULEINVALID_ERR =201,

            API_MODULEENTRY_ERR =200,

            API_MODULELOAD_ERR =199,

            API_MODULEMISSING_ERR =198,

            API_PROCESS_FINISH =197,

            API_PROCESS_ABORTED_ERR =196,

            API_INIT_WARN =195,

            API_QUIT_ERR =194,

            API_INIT_ERR =193,

            API_INCORRECTMODULEVERSION_ERR =192,

            CHR_INIT_ERR =135,

            CHR_LANGSET_CODEPAGE_ERR =134,

            CHR_MISSINGEXPORT_ERR =133,

            CHR_CODELENGTH_ERR =132,

            CHR_SETFILE_ERR =131,

            CHR_NOMORE_WARN =130,

            CHR_ILLEGALSETTING_ERR =129,

            CHR_ILLEGALCODE_ERR =128,

            MEM_INVALIDPOINTER_ERR =65,

            MEM_NOTENOUGH_ERR =64,

            FILE_NOMORE_WARN =18,

            FILE_TOOLARGE_ERR =17,

            FILE_SHARE =16,

            FILE_IO_ERR =15,

            FILE_DISKFULL_ERR =14,

            FILE_MEM_ERR =13,

            FILE_INIT_ERR =12,

            FILE_SYNTAX_ERR =11,

            FILE_SEEK_ERR =10,

            FILE_NOTFOUND_ERR =9,

            FILE_OPEN_ERR =8,

            FILE_CREATE_ERR =7,

            FILE_REMOVE_ERR =6,

            FILE_ACCESS_ERR =5,

            FILE_WRITE_ERR =4,

            FILE_READ_ERR =3,

            FILE_ERR =2,
                        
            REC_OK =0,        
        }
        /*  LANGUAGES is the enumeration of all supported interface and document lagnauges.
            Some of the languages present in the enum may be not supported by the recognition core
            in this release of the product. Plese see RecLoadLanguageFiles description for
            the list of languages suppported by actual version of the product

            Like in RecSetLanguages() it's necessary to specify IMPORTANT constants for certain OCR'ing languages:
        */
        public enum LANGUAGES : int
        {
            /// <summary>
            /// LANG_START and LANG_UD share -3, so Enum.ToString or Enum.GetName on -3 may return
            /// either name, and a switch cannot list both as cases. The languages proper run from 0
            /// to 118 with no gaps and LANG_SIZE, 119, is their count; the negative values sit
            /// outside that range.
            /// </summary>
            LANG_NO    = -1,
            LANG_AUTO  = -2,
            LANG_START = -3,
            LANG_UD    = -3,       /* used as a base for linguistically correct sorting in FPRO */

            LANG_ENG = 0,
            LANG_GER = 1,
            LANG_FRE = 2,
            LANG_DUT = 3,
            LANG_NOR = 4,
            LANG_SWE = 5,
            LANG_FIN = 6,
            LANG_DAN = 7,
            LANG_ICE = 8,
            LANG_POR = 9,
            LANG_SPA = 10,
            LANG_CAT = 11,
            LANG_GAL = 12,
            LANG_ITA = 13,
            LANG_MAL = 14,
            LANG_GRE = 15,
            LANG_POL = 16,
            LANG_CZH = 17,
            LANG_SLK = 18,
            LANG_HUN = 19,
            LANG_SLN = 20,
            LANG_CRO = 21,
            LANG_ROM = 22,
            LANG_ALB = 23,
            LANG_TUR = 24,
            LANG_EST = 25,
            LANG_LAT = 26,
            LANG_LIT = 27,
            LANG_ESP = 28,
            LANG_SRL = 29,
            LANG_SRB = 30,
            LANG_MAC = 31,
            LANG_MOL = 32, 
            LANG_BUL = 33, 
            LANG_BEL = 34, 
            LANG_UKR = 35, 
            LANG_RUS = 36, 

            LANG_AFR = 37,
            LANG_AYM = 38,
            LANG_BAS = 39,
            LANG_BEM = 40,
            LANG_BLA = 41,
            LANG_BRE = 42,
            LANG_BRA = 43,
            LANG_BUG = 44,
            LANG_CHA = 45,
            LANG_CHE = 46,
            LANG_CHU = 47,
            LANG_COR = 48,
            LANG_CRW = 49,
            LANG_ESK = 50,
            LANG_FAR = 51,
            LANG_FIJ = 52,
            LANG_FRI = 53,
            LANG_FRU = 54,
            LANG_GLI = 55,
            LANG_GLS = 56,
            LANG_GAN = 57,
            LANG_GUA = 58,
            LANG_HAN = 59,
            LANG_HAW = 60,
            LANG_IDO = 61,
            LANG_IND = 62,
            LANG_INT = 63,
            LANG_KAB = 64,
            LANG_KAS = 65,
            LANG_KAW = 66,
            LANG_KIK = 67,
            LANG_KON = 68,
            LANG_KPE = 69,
            LANG_KUR = 70,
            LANG_LTN = 71,
            LANG_LUB = 72,
            LANG_LUX = 73,
            LANG_MLG = 74,
            LANG_MLY = 75,
            LANG_MLN = 76,
            LANG_MAO = 77,
            LANG_MAY = 78,
            LANG_MIA = 79,
            LANG_MIN = 80,
            LANG_MOH = 81,
            LANG_NAH = 82,
            LANG_NYA = 83,
            LANG_OCC = 84,
            LANG_OJI = 85,
            LANG_PAP = 86,
            LANG_PID = 87,
            LANG_PRO = 88,
            LANG_QUE = 89,
            LANG_RHA = 90,
            LANG_ROY = 91,
            LANG_RUA = 92,
            LANG_RUN = 93,
            LANG_SAM = 94,
            LANG_SAR = 95,
            LANG_SHO = 96,
            LANG_SIO = 97,
            LANG_SMI = 98,
            LANG_SML = 99,
            LANG_SMN = 100,
            LANG_SMS = 101,
            LANG_SOM = 102,
            LANG_SOT = 103,
            LANG_SUN = 104,
            LANG_SWA = 105,
            LANG_SWZ = 106,
            LANG_TAG = 107,
            LANG_TAH = 108,
            LANG_TIN = 109,
            LANG_TON = 110,
            LANG_TUN = 111,
            LANG_VIS = 112,
            LANG_WEL = 113,
            LANG_WEN = 114,
            LANG_WOL = 115,
            LANG_XHO = 116,
            LANG_ZAP = 117,
            LANG_ZUL = 118,

            LANG_SIZE = 119
        }

        /*  Modules of the OCR, listed according to the way how they proceed recognition frame /SPEED/
            and their possibility to absorb fonts diversity /ACCURACY/.
        */
        public enum RECOGNITIONMODULE : int
        {
        /// <summary>
        /// RM_AUTO is 0, so it is the default of ZONE.rm; members run from 0 to 14 and RM_SIZE, 15,
        /// is their count.
        /// </summary>
        RM_AUTO=0,
        RM_OMNIFONT_MTX=1,
        RM_OMNIFONT_MOR=2,
        RM_DOT=3,
        RM_BAR=4,
        RM_OMR=5,
        RM_HNR=6,
        RM_RER=7,
        RM_BRA=8,
        RM_MAT=9,
        RM_BAR2D=10,
        RM_OMNIFONT_PLUS2W=11,
        RM_OMNIFONT_FRX=12,
        RM_OMNIFONT_PLUS3W=13,
        RM_ASIAN=14,
        RM_SIZE=15
        }
    }
}
