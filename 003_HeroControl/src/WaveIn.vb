Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Records dictation beside WaveOut: the same 8 kHz 8-bit mono PCM, in blocks of BlockSize bytes
''' that Save appends to the memo, so WaveOut plays them back block by block. As with WaveOut.Play,
''' Preload and Start return True on failure.
''' </summary>
Public Class WaveIn
    Implements System.IDisposable

    Private Const BlockSize As Integer = 32768
    Private Const CallbackWindow As Integer = 65536
    Private Const WhdrDone As Integer = 1

    Private Declare Function waveInGetNumDevs Lib "winmm.dll" () As Integer
    Private Declare Function waveInOpen Lib "winmm.dll" (ByRef phwi As IntPtr, ByVal uDeviceID As Integer, ByVal pwfx As Wave.WAVEFORMATEX, ByVal dwCallback As IntPtr, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Wave.MMSYSERR
    Private Declare Function waveInPrepareHeader Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR
    Private Declare Function waveInUnprepareHeader Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR
    Private Declare Function waveInAddBuffer Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR
    Private Declare Function waveInStart Lib "winmm.dll" (ByVal hwi As IntPtr) As Wave.MMSYSERR
    Private Declare Function waveInReset Lib "winmm.dll" (ByVal hwi As IntPtr) As Wave.MMSYSERR
    Private Declare Function waveInClose Lib "winmm.dll" (ByVal hwi As IntPtr) As Wave.MMSYSERR

    Private m_hwi As IntPtr = IntPtr.Zero
    Private m_whdr(1) As Wave.WAVEHDR
    Private mobjBlocks As New System.Collections.ArrayList
    Private mblnRecording As Boolean
    Private m_msgWindow As SoundMessageWindow

    ''' <summary>
    ''' Receives MM_WIM_DATA, posted by the driver each time a buffer is full.
    ''' </summary>
    Private Class SoundMessageWindow
        Inherits Form
        Public Const MM_WIM_DATA As Integer = 960
        Private m_wi As WaveIn

        Public Sub New(ByVal wi As WaveIn)
            m_wi = wi
        End Sub
        Protected Overrides Sub WndProc(ByRef msg As Message)
            If msg.Msg = MM_WIM_DATA Then m_wi.Collect()
            MyBase.WndProc(msg)
        End Sub
    End Class

    Public Sub New()
        m_msgWindow = New SoundMessageWindow(Me)
    End Sub

    Public Function NumDevices() As Integer
        Return waveInGetNumDevs()
    End Function

    ''' <summary>
    ''' Opens the device and queues two buffers for double buffering.
    ''' </summary>
    Public Function Preload() As Boolean
        Dim wf As New Wave.WAVEFORMATEX
        wf.wFormatTag = 1
        wf.nChannels = 1
        wf.nSamplesPerSec = 8000
        wf.wBitsPerSample = 8
        wf.nBlockAlign = 1
        wf.nAvgBytesPerSec = 8000
        If waveInOpen(m_hwi, 0, wf, m_msgWindow.Handle, 0, CallbackWindow) <> Wave.MMSYSERR.NOERROR Then Return True
        For i As Integer = 0 To 1
            m_whdr(i) = New Wave.WAVEHDR
            m_whdr(i).Read(New Byte(BlockSize - 1) {}, BlockSize, 1)
            If waveInPrepareHeader(m_hwi, m_whdr(i), Marshal.SizeOf(m_whdr(i))) <> Wave.MMSYSERR.NOERROR OrElse _
               waveInAddBuffer(m_hwi, m_whdr(i), Marshal.SizeOf(m_whdr(i))) <> Wave.MMSYSERR.NOERROR Then Return True
        Next
        Return False
    End Function

    Public Function Start() As Boolean
        mblnRecording = waveInStart(m_hwi) = Wave.MMSYSERR.NOERROR
        Return Not mblnRecording
    End Function

    ''' <summary>
    ''' Stops the device; the buffers it hands back, partly filled, become the last blocks.
    ''' </summary>
    Public Sub StopRecord()
        mblnRecording = False
        waveInReset(m_hwi)
        Collect()
    End Sub

    ''' <summary>
    ''' Appends the recorded blocks to objArrayList (a new list when it is Nothing) and returns it.
    ''' With nothing recorded the list comes back as it was given, Nothing included. Blocks are kept
    ''' at compression 1, the form WaveOut.Play takes.
    ''' </summary>
    Public Function Save(ByVal objArrayList As System.Collections.ArrayList, ByVal intCompression As Integer) As System.Collections.ArrayList
        If mobjBlocks.Count <> 0 Then
            If objArrayList Is Nothing Then objArrayList = New System.Collections.ArrayList
            objArrayList.AddRange(mobjBlocks)
        End If
        Return objArrayList
    End Function

    ''' <summary>
    ''' Takes each buffer the driver is done with as one block, and queues it again while recording.
    ''' </summary>
    Private Sub Collect()
        For Each objHeader As Wave.WAVEHDR In m_whdr
            If Not objHeader Is Nothing AndAlso (objHeader.dwFlags And WhdrDone) <> 0 AndAlso objHeader.dwBytesRecorded > 0 Then
                mobjBlocks.Add(objHeader.Data())
                objHeader.dwBytesRecorded = 0
                If mblnRecording Then waveInAddBuffer(m_hwi, objHeader, Marshal.SizeOf(objHeader))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        If m_hwi <> IntPtr.Zero Then
            waveInReset(m_hwi)
            For Each objHeader As Wave.WAVEHDR In m_whdr
                If Not objHeader Is Nothing Then waveInUnprepareHeader(m_hwi, objHeader, Marshal.SizeOf(objHeader))
            Next
            waveInClose(m_hwi)
            m_hwi = IntPtr.Zero
        End If
        For Each objHeader As Wave.WAVEHDR In m_whdr
            If Not objHeader Is Nothing Then objHeader.Dispose()
        Next
        m_msgWindow.Dispose()
    End Sub

End Class
