using System.Runtime.InteropServices;

namespace Leadtools.Kernel.Ocr
{
    // The engine's own records as Module's native entry points take them. The wrapper only passes
    // them by pointer; where it reads or lays out memory itself, the layout below follows it.

    /// <summary>An image the engine loaded; its contents belong to the engine.</summary>
    internal struct tagRECIMGSTRUCT { }

    /// <summary>Same 16 bytes as ScanSoftSDK.RECT: left, top, right, bottom.</summary>
    [StructLayout(LayoutKind.Sequential, Pack = 2)]
    internal struct tagRECT { public int left, top, right, bottom; }

    /// <summary>Same 8 bytes as ScanSoftSDK.MODULEINFO.</summary>
    [StructLayout(LayoutKind.Sequential, Pack = 2)]
    internal struct tagMODULEINFO { public int Version, InitError; }

    /// <summary>Five ints at offsets 0-16 and the content address at 20, as PROGRESSMONITOR reads it.</summary>
    [StructLayout(LayoutKind.Sequential, Pack = 2)]
    internal struct tagPROGRESSMONITOR { public int ProcessId, Percent, iChrNumber, iChrRejected, ObjectSize, ObjectContent; }

    /// <summary>One 36-byte letter, the layout of ScanSoftSDK.LETTER, which RecPutLetters hands over as is.</summary>
    [StructLayout(LayoutKind.Sequential, Size = 36)]
    internal struct tagLETTER { }

    internal struct tagIMG_INFO { }
    internal struct tagZONE { }
    internal struct tagHNR_BOXDATA { }
    internal struct tagSTATISTIC { }
    internal struct tagOUTPUTCONVERTERINFO { }
    internal struct tagOUTDOCUMENT { }
    internal struct tagOUTPARAGRAPH { }
    internal struct tagOUTCHARACTER { }
    internal struct tagOUTMARK { }
}
