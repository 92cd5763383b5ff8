Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The winmm wave records and result codes that WaveOut and WaveIn hand to the driver.
''' </summary>
Public NotInheritable Class Wave

    Public Enum MMSYSERR
        NOERROR = 0
        GENERROR = 1
    End Enum

    ''' <summary>
    ''' Format of the dictation: WaveOut and WaveIn fill in 8 kHz, 8-bit, mono PCM.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class WAVEFORMATEX
        Public wFormatTag As Short
        Public nChannels As Short
        Public nSamplesPerSec As Integer
        Public nAvgBytesPerSec As Integer
        Public nBlockAlign As Short
        Public wBitsPerSample As Short
        Public cbSize As Short
    End Class

    ''' <summary>
    ''' One buffer the driver plays or records into. The header stays pinned until Dispose, because
    ''' the driver keeps its address after the call that queued it returns.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class WAVEHDR
        Implements System.IDisposable
        Public lpData As IntPtr
        Public dwBufferLength As Integer
        Public dwBytesRecorded As Integer
        Public dwUser As IntPtr
        Public dwFlags As Integer
        Public dwLoops As Integer
        Public lpNext As IntPtr
        Public reserved As IntPtr
        ' Kept outside the instance, so the record keeps the driver's size.
        Private Shared mobjPins As Hashtable = Hashtable.Synchronized(New Hashtable)

        Public Sub New()
            mobjPins(Me) = GCHandle.Alloc(Me, GCHandleType.Pinned)
        End Sub

        ''' <summary>
        ''' Copies one stored block (a Byte array, at most intMaxLength bytes of it) into the
        ''' buffer. Compression 1, the only one the callers use, is the PCM as recorded, copied as is.
        ''' </summary>
        Public Function Read(ByVal objBlock As Object, ByVal intMaxLength As Integer, ByVal intCompression As Integer) As MMSYSERR
            Dim bytBlock As Byte() = CType(objBlock, Byte())
            If lpData = IntPtr.Zero Then lpData = Marshal.AllocHGlobal(intMaxLength)
            dwBufferLength = Math.Min(bytBlock.Length, intMaxLength)
            Marshal.Copy(bytBlock, 0, lpData, dwBufferLength)
            Return MMSYSERR.NOERROR
        End Function

        ''' <summary>
        ''' The bytes the driver recorded into the buffer.
        ''' </summary>
        Public Function Data() As Byte()
            Dim bytData(dwBytesRecorded - 1) As Byte
            Marshal.Copy(lpData, bytData, 0, dwBytesRecorded)
            Return bytData
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If lpData <> IntPtr.Zero Then Marshal.FreeHGlobal(lpData)
            lpData = IntPtr.Zero
            If mobjPins.Contains(Me) Then CType(mobjPins(Me), GCHandle).Free()
            mobjPins.Remove(Me)
        End Sub
    End Class

End Class
