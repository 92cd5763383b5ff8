/*
 * Declares the managed entry points of a native recognition library as static extern methods, and
 * adds two static relay methods that pass native-pointer callbacks on to handler delegates held by
 * the shared ScanSoftSDK.Instance object. Every extern is marked Unmanaged and PreserveSig, so the
 * native int result comes back as is instead of being turned into an exception.
 * SuppressUnmanagedCodeSecurity also removes the per-call security stack walk. Most entries
 * exchange data through raw pointers: scalars go in as int or ushort, many results come back
 * through int* or ushort* out pointers, and strings travel as sbyte* or ushort* buffers. Callers
 * therefore need an unsafe context and must keep any managed buffer pinned for the whole call. The
 * class keeps no state of its own; the relays read the _progmon and _checkWord fields on every
 * call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
using Leadtools.Kernel.Ocr;


// Functions of ScanSoft ScanSoftSDK
internal class Module
{
	#region Module methods

	#region RecInit

	/// <summary>
	/// Takes one uint by value and no pointers, so unlike most entries here it needs no pinned
	/// memory; RecInitS further down takes the same leading uint type plus a byte-string pointer.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecInit(uint p0);

	#endregion

	#region RecQuit

	/// <summary>
	/// Takes no arguments, so whatever it acts on is held by native code; this class keeps no
	/// handle it could release or check afterwards.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecQuit();

	#endregion

	#region RecAbortProcess

	/// <summary>
	/// Like the other argument-less entries, its only output is the int it returns, which is handed
	/// back unchanged because of PreserveSig.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecAbortProcess();

	#endregion

	#region RecSetDefaults

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetDefaults();

	#endregion

	#region RecSetImgSource

	/// <summary>
	/// Takes the int by value; RecGetImgSource further down has the mirror signature with an int
	/// pointer, which is how values of this kind come back across this boundary.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgSource(int p0);

	#endregion

	#region RecSetImgResolEnhancement

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgResolEnhancement(int p0);

	#endregion

	#region RecFreeImg

	/// <summary>
	/// Receives the tagRECIMGSTRUCT pointer by value, so native code cannot clear the caller's
	/// variable; after the call that variable still holds the same address, and it is up to the
	/// caller to stop using it or reset it.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecFreeImg(tagRECIMGSTRUCT* p0);

	#endregion

	#region RecPreprocessImg

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecPreprocessImg(tagRECIMGSTRUCT* p0);

	#endregion

	#region RecSetImgConvMode

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgConvMode(int p0);

	#endregion

	#region RecSetImgBinarizationMode

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgBinarizationMode(int p0);

	#endregion

	#region RecSetImgRotation

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgRotation(int p0);

	#endregion

	#region RecSetImgFormat

	/// <summary>
	/// Three ints pass by value in positional order; because they share one type, swapping two
	/// arguments still compiles and silently sends different values to native code. RecSetOmrParams
	/// has the same shape.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetImgFormat(int p0, int p1, int p2);

	#endregion

	#region RecStopReadImg

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecStopReadImg();

	#endregion

	#region RecSetDecompMethod

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetDecompMethod(int p0);

	#endregion

	#region RecSetNongriddedTableDetect

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetNongriddedTableDetect(int p0);

	#endregion

	#region RecSetForceSingleColumn

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetForceSingleColumn(int p0);

	#endregion

	#region RecLocateZones

	/// <summary>
	/// Mixes an image pointer with a tagRECT pointer; both structs must stay at fixed addresses
	/// during the call, which a stack local or a fixed statement provides.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecLocateZones(tagRECIMGSTRUCT* p0, tagRECT* p1);

	#endregion

	#region RecDeleteZone

	/// <summary>
	/// Pairs the image pointer with an int passed by value, unlike the zone entries further down,
	/// which also take a tagZONE pointer.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecDeleteZone(tagRECIMGSTRUCT* p0, int p1);

	#endregion

	#region RecDeleteAllZone

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecDeleteAllZone(tagRECIMGSTRUCT* p0);

	#endregion

	#region RecSetDefaultFillingMethod

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetDefaultFillingMethod(int p0);

	#endregion

	#region RecSetDefaultFilter

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetDefaultFilter(int p0);

	#endregion

	#region RecSetRMTradeoff

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetRMTradeoff(int p0);

	#endregion

	#region RecSetMorFaxed

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetMorFaxed(int p0);

	#endregion

	#region RecSetHnrStyle

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetHnrStyle(int p0);

	#endregion

	#region RecSetOmrParams

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetOmrParams(int p0, int p1, int p2);

	#endregion

	#region RecSetSpell

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetSpell(int p0);

	#endregion

	#region RecSetSpellCorrection

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetSpellCorrection(int p0);

	#endregion

	#region RecSetSpellLanguage

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetSpellLanguage(int p0);

	#endregion

	#region RecSetUserDictionary

	/// <summary>
	/// The sbyte* parameters are raw 8-bit character pointers with no length and no marshalling
	/// attribute, so the caller converts managed strings to byte buffers itself; for example,
	/// Marshal.StringToHGlobalAnsi gives a null-terminated buffer that must later be released with
	/// Marshal.FreeHGlobal.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetUserDictionary(sbyte* p0, sbyte* p1);

	#endregion

	#region RecOpenMaintenanceUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecOpenMaintenanceUD();

	#endregion

	#region RecCloseMaintenanceUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecCloseMaintenanceUD();

	#endregion

	#region RecSetParalelRecognition

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetParalelRecognition(int p0);

	#endregion

	#region RecSetRejectionSymbol

	/// <summary>
	/// Takes a 16-bit unsigned value, the same width as a C# char, so a char converts with an
	/// explicit cast and no data is lost.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetRejectionSymbol(ushort p0);

	#endregion

	#region RecSetMissingSymbol

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetMissingSymbol(ushort p0);

	#endregion

	#region RecSetOutputLevel

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecSetOutputLevel(int p0);

	#endregion

	#region RecFreeText

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern int RecFreeText();

	#endregion

	#region RecLoadLicenseFile

	/// <summary>
	/// One byte-string pointer followed by two uint values by value; only the first argument needs
	/// a pinned or unmanaged buffer.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecLoadLicenseFile(sbyte* p0, uint p1, uint p2);

	#endregion

	#region RecGetModulesInfo

	/// <summary>
	/// Both parameters are out pointers: native code can store a tagMODULEINFO pointer into the
	/// first and a uint into the second, so the caller passes the addresses of two locals.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetModulesInfo(tagMODULEINFO** p0, uint* p1);

	#endregion

	#region RecSaveSettings

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSaveSettings(sbyte* p0);

	#endregion

	#region RecLoadSettings

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecLoadSettings(sbyte* p0);

	#endregion

	#region RecGetImgSource

	/// <summary>
	/// Mirrors RecSetImgSource: the value comes back through p0 rather than the return value, which
	/// stays free for the native int result. The caller passes &amp;local, and that location must
	/// be writable for the call.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetImgSource(int* p0);

	#endregion

	#region RecLoadImg

	/// <summary>
	/// Takes a pointer to a tagRECIMGSTRUCT pointer, which lets native code store an address into
	/// the caller's variable; the caller passes &amp;img for a tagRECIMGSTRUCT* local, and the
	/// image entries that take tagRECIMGSTRUCT* accept that variable directly.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecLoadImg(tagRECIMGSTRUCT** p0);

	#endregion

	#region RecIsImgPalette

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecIsImgPalette(tagRECIMGSTRUCT* p0, int* p1);

	#endregion

	#region RecGetImgPalette

	/// <summary>
	/// The byte buffer travels without any size, so the caller has to supply one large enough for
	/// whatever native code touches; the declaration gives no bound to check against.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetImgPalette(tagRECIMGSTRUCT* p0, byte* p1);

	#endregion

	#region RecSetImgPalette

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetImgPalette(tagRECIMGSTRUCT* p0, byte* p1);

	#endregion

	#region RecSetImgMemory

	/// <summary>
	/// Both the byte buffer and the tagIMG_INFO struct are raw pointers and must stay at fixed
	/// addresses for the call, for example inside one fixed block.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetImgMemory(byte* p0, tagIMG_INFO* p1);

	#endregion

	#region RecGetImgInfo

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetImgInfo(tagRECIMGSTRUCT* p0, tagIMG_INFO* p1);

	#endregion

	#region RecDetectImgSkew

	/// <summary>
	/// Two separate int out pointers follow the image pointer, so one call can return two ints;
	/// both must point to writable locations.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecDetectImgSkew(tagRECIMGSTRUCT* p0, int* p1, int* p2);

	#endregion

	#region RecStartReadImg

	/// <summary>
	/// Four parameters of different kinds in one call: an image pointer, a tagRECT pointer, an int
	/// by value and a ushort pointer, each of which the caller prepares separately.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecStartReadImg(tagRECIMGSTRUCT* p0, tagRECT* p1, int p2, ushort* p3);

	#endregion

	#region RecReadImg

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecReadImg(byte* p0);

	#endregion

	#region RecSaveImg

	/// <summary>
	/// The argument order differs from most image entries here: the byte-string pointer comes first
	/// and the image pointer third, with ints in the second and fourth positions.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSaveImg(sbyte* p0, int p1, tagRECIMGSTRUCT* p2, int p3);

	#endregion

	#region RecGetDecompMethod

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetDecompMethod(int* p0);

	#endregion

	#region RecGetNongriddedTableDetect

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetNongriddedTableDetect(int* p0);

	#endregion

	#region RecGetForceSingleColumn

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetForceSingleColumn(int* p0);

	#endregion

	#region RecGetZoneCount

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetZoneCount(tagRECIMGSTRUCT* p0, int* p1);

	#endregion

	#region RecGetZoneInfo

	/// <summary>
	/// RecGetZoneInfo, RecUpdateZone and RecInsertZone share this shape of image pointer, tagZONE
	/// pointer and int, so a tagZONE local can be passed to any of them by address.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetZoneInfo(tagRECIMGSTRUCT* p0, tagZONE* p1, int p2);

	#endregion

	#region RecUpdateZone

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecUpdateZone(tagRECIMGSTRUCT* p0, tagZONE* p1, int p2);

	#endregion

	#region RecInsertZone

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecInsertZone(tagRECIMGSTRUCT* p0, tagZONE* p1, int p2);

	#endregion

	#region RecSaveZones

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSaveZones(tagRECIMGSTRUCT* p0, sbyte* p1);

	#endregion

	#region RecLoadZones

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecLoadZones(tagRECIMGSTRUCT* p0, sbyte* p1);

	#endregion

	#region RecGetDefaultFillingMethod

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetDefaultFillingMethod(int* p0);

	#endregion

	#region RecDetectFillingMethod

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecDetectFillingMethod(tagRECIMGSTRUCT* p0, int* p1);

	#endregion

	#region RecIsChrEnabled

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecIsChrEnabled(ushort p0, int* p1);

	#endregion

	#region RecGetDefaultFilter

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetDefaultFilter(int* p0);

	#endregion

	#region RecSetLanguages

	/// <summary>
	/// Unlike the scalar setters, this setter takes an int pointer, and no count comes with it; how
	/// many ints native code reads is not fixed by this signature.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetLanguages(int* p0);

	#endregion

	#region RecGetLanguages

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetLanguages(int* p0);

	#endregion

	#region RecSetLanguagesPlus

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetLanguagesPlus(ushort* p0);

	#endregion

	#region RecGetLanguagesPlus

	/// <summary>
	/// The Get forms for languages and filters take a uint next to the ushort buffer, which their
	/// Set forms lack, so reading back needs both a buffer and that extra value.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetLanguagesPlus(ushort* p0, uint p1);

	#endregion

	#region RecSetFilterPlus

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetFilterPlus(ushort* p0);

	#endregion

	#region RecGetFilterPlus

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetFilterPlus(ushort* p0, uint p1);

	#endregion

	#region RecGetRMTradeoff

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetRMTradeoff(int* p0);

	#endregion

	#region RecGetMorFaxed

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetMorFaxed(int* p0);

	#endregion

	#region RecGetHnrStyle

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetHnrStyle(int* p0);

	#endregion

	#region RecSetHnrParams

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetHnrParams(tagHNR_BOXDATA* p0, int p1);

	#endregion

	#region RecGetHnrParams

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetHnrParams(tagHNR_BOXDATA* p0, int* p1);

	#endregion

	#region RecGetOmrParams

	/// <summary>
	/// Mirrors RecSetOmrParams with three int out pointers instead of three ints by value; all
	/// three must be valid writable addresses.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetOmrParams(int* p0, int* p1, int* p2);

	#endregion

	#region RecGetSpell

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetSpell(int* p0);

	#endregion

	#region RecGetSpellCorrection

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetSpellCorrection(int* p0);

	#endregion

	#region RecGetSpellLanguage

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetSpellLanguage(int* p0);

	#endregion

	#region RecGetFirstSpellLanguage

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetFirstSpellLanguage(int* p0);

	#endregion

	#region RecGetNextSpellLanguage

	/// <summary>
	/// No handle or index is passed, so the position between the First and Next calls can only be
	/// kept by native code; two interleaved walks cannot be told apart by these signatures. The
	/// same holds for the text-format and section walks.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetNextSpellLanguage(int* p0);

	#endregion

	#region RecGetUserDictionary

	/// <summary>
	/// Two buffer pointers, each followed by a uint, in contrast to RecSetUserDictionary, which
	/// takes the two byte-string pointers alone.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetUserDictionary(sbyte* p0, uint p1, sbyte* p2, uint p3);

	#endregion

	#region RecGetUDState

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetUDState(int* p0);

	#endregion

	#region RecSaveUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSaveUD(sbyte* p0);

	#endregion

	#region RecGetFirstSectionUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetFirstSectionUD(sbyte* p0, uint p1);

	#endregion

	#region RecGetNextSectionUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetNextSectionUD(sbyte* p0, uint p1);

	#endregion

	#region RecAddItemUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecAddItemUD(sbyte* p0, ushort* p1, uint p2);

	#endregion

	#region RecDeleteItemUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecDeleteItemUD(sbyte* p0, ushort* p1, uint p2);

	#endregion

	#region RecGetFirstItemUD

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetFirstItemUD(sbyte* p0, ushort* p1, uint p2, uint* p3);

	#endregion

	#region RecGetNextItemUD

	/// <summary>
	/// The Next form drops the leading byte-string argument that RecGetFirstItemUD takes, so
	/// whatever that argument selected has to be carried by native code between calls.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetNextItemUD(ushort* p0, uint p1, uint* p2);

	#endregion

	#region RecRecognize

	/// <summary>
	/// Takes the image pointer and a byte-string pointer; the byte string needs the same manual
	/// conversion as every other sbyte* argument here.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecRecognize(tagRECIMGSTRUCT* p0, sbyte* p1);

	#endregion

	#region RecGetParalelRecognition

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetParalelRecognition(int* p0);

	#endregion

	#region RecGetStatistics

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetStatistics(tagSTATISTIC* p0);

	#endregion

	#region RecConvert2Doc

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecConvert2Doc(sbyte* p0, sbyte* p1);

	#endregion

	#region RecGetRejectionSymbol

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetRejectionSymbol(ushort* p0);

	#endregion

	#region RecGetMissingSymbol

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetMissingSymbol(ushort* p0);

	#endregion

	#region RecSetTextFormat

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetTextFormat(sbyte* p0);

	#endregion

	#region RecGetTextFormat

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetTextFormat(sbyte* p0, uint p1);

	#endregion

	#region RecGetTextFormatInfo

	/// <summary>
	/// Pairs a byte-string input with a tagOUTPUTCONVERTERINFO pointer, so the struct is passed by
	/// address and must be writable storage.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetTextFormatInfo(sbyte* p0, tagOUTPUTCONVERTERINFO* p1);

	#endregion

	#region RecGetFirstTextFormat

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetFirstTextFormat(sbyte* p0, uint p1);

	#endregion

	#region RecGetNextTextFormat

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetNextTextFormat(sbyte* p0, uint p1);

	#endregion

	#region RecGetOutputLevel

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetOutputLevel(int* p0);

	#endregion

	#region RecSetOutputParameters

	/// <summary>
	/// Takes four struct pointers in a fixed order; RecGetOutputParameters below has the identical
	/// parameter list, so the same four locals can be used for both.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecSetOutputParameters(tagOUTDOCUMENT* p0, tagOUTPARAGRAPH* p1, tagOUTCHARACTER* p2, tagOUTMARK* p3);

	#endregion

	#region RecGetOutputParameters

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetOutputParameters(tagOUTDOCUMENT* p0, tagOUTPARAGRAPH* p1, tagOUTCHARACTER* p2, tagOUTMARK* p3);

	#endregion

	#region RecGetLetters

	/// <summary>
	/// Receives a tagLETTER pointer and an int through out pointers, while RecPutLetters below
	/// takes a tagLETTER pointer and an int by value, so one call's outputs match the other's
	/// inputs in type.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetLetters(tagRECIMGSTRUCT* p0, tagLETTER** p1, int* p2);

	#endregion

	#region RecPutLetters

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecPutLetters(tagRECIMGSTRUCT* p0, tagLETTER* p1, int p2);

	#endregion

	#region RecWriteRDFile

	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecWriteRDFile(tagRECIMGSTRUCT* p0, sbyte* p1);

	#endregion

	#region RecGetText

	/// <summary>
	/// Both parameters are out pointers: a byte pointer and an int can be written into the caller's
	/// locals, so the caller passes the addresses of a byte* and an int.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecGetText(byte** p0, int* p1);

	#endregion

	#region RecInitS

	/// <summary>
	/// Takes the same uint type as RecInit, followed by one byte-string pointer.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe int RecInitS(uint p0, sbyte* p1);

	#endregion

	#region GetSystemDirectoryW

	/// <summary>
	/// The Windows system-directory function: it writes the path as UTF-16 into p0, whose capacity
	/// p1 is counted in characters. It returns the characters copied without the terminator, the
	/// size needed if p1 is too small, or 0 on failure.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.Unmanaged), SuppressUnmanagedCodeSecurity]
	public static extern unsafe uint GetSystemDirectoryW(ushort* p0, uint p1);

	#endregion
	
	#region Callbacks

	/// <summary>
	/// The handler is looked up through ScanSoftSDK.Instance on every call rather than captured
	/// once, so whatever delegate is in _progmon at that moment gets the notification.
	/// </summary>
	public static unsafe int ProgressRelay(tagPROGRESSMONITOR* progressMonitor)
	{
		ScanSoftSDK sdk = ScanSoftSDK.Instance;
		// With no handler set, the relay returns 0 at once and never reads the native structure.
		if (sdk._progmon != null)
		{
			// Wraps the raw tagPROGRESSMONITOR pointer in the managed PROGRESSMONITOR struct, so
			// the handler works with a managed value instead of raw memory.
			ScanSoftSDK.PROGRESSMONITOR managedProgressMonitor = new ScanSoftSDK.PROGRESSMONITOR(progressMonitor);
			// The handler's int becomes this method's return value unchanged, so native code sees
			// exactly what the handler chose.
			return sdk._progmon(ref managedProgressMonitor);
		}
		return 0;
	}

	/// <summary>
	/// Turns a native UTF-16 word and an in/out opinion int into managed values for the _checkWord
	/// handler, then writes the handler's decision back through the same int pointer.
	/// </summary>
	public static unsafe uint CheckWordRelay(int nZone, ushort* pTobechecked, int* pOpinion)
	{
		ScanSoftSDK sdk = ScanSoftSDK.Instance;
		if (sdk._checkWord != null)
		{
			ScanSoftSDK.CHECKWORDRETURNCODE retCode;
			// PtrToStringUni reads UTF-16 code units up to the first null, so pTobechecked must
			// point to a null-terminated string; a null pointer gives the handler a null string.
			string s = Marshal.PtrToStringUni(new IntPtr(pTobechecked));
			// The opinion is read before the call, so the handler starts from the native value.
			// pOpinion is dereferenced unconditionally here and must be valid, and the cast does
			// not check enum members: 7 arrives as (CHECKWORDRETURNCODE)7.
			retCode = (ScanSoftSDK.CHECKWORDRETURNCODE)(*pOpinion);
			// Passing retCode by ref lets the handler replace it, and the next line stores the
			// result back; for example, a native 1 that the handler changes to 0 leaves 0 in
			// native memory.
			uint ret = sdk._checkWord(nZone, s, ref retCode);
			*pOpinion = (int)retCode;

			// The handler's uint is returned without change.
			return ret;
		}
		// Without a handler, returns 0 and reads neither the word nor the opinion, so *pOpinion
		// keeps its native value.
		return 0;
	}

	#endregion

	#endregion

}
