' Plays a list of audio blocks through the Windows waveOut API as 8 kHz, 8-bit mono PCM, using two
' wave headers in turn so that one block plays while the next is queued. WaveOut owns two objects:
' a hidden SoundMessageWindow whose handle receives the driver's callbacks, and a WaveFile that
' holds the device handle, the headers and the block counters. Play opens the device and queues
' one block. The open message starts a 50 ms timer whose tick calls LoadBuffer to queue the next
' block, and each done message calls BlockDone, which restarts the timer until the last block
' ends. The device is then closed, and the Done event is raised by WaveFile and passed on by
' WaveOut.
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class WaveOut

    Inherits Object
    Implements System.IDisposable

    Public Event Done()
    Public Class WaveFile
        Implements System.IDisposable
        Public Event Done() 'raised just when last block is done playing

        Protected mintCompression As Integer
        Protected m_hwo As IntPtr = IntPtr.Zero
        ''' <summary>
        ''' Two headers, picked by block parity, so the header being refilled is never the one the
        ''' device is playing.
        ''' </summary>
        Protected m_whdr() As Wave.WAVEHDR = Nothing
        Protected m_numBlocks As Integer
        ''' <summary>
        ''' Index of the block being played; BlockDone advances it once per done message.
        ''' </summary>
        Protected m_curBlock As Integer
        ''' <summary>
        ''' Index of the next list item to load; it stays ahead of m_curBlock by the blocks already
        ''' queued.
        ''' </summary>
        Protected m_readBlock As Integer
        Protected mobjArrayList As System.Collections.ArrayList

        Public Sub New()
            MyBase.New()
            ReDim m_whdr(1)
        End Sub
        Public Function Play(ByVal objArrayList As System.Collections.ArrayList, ByVal intCompression As Integer, ByVal hwnd As IntPtr, ByVal curBlock As Integer) As Wave.MMSYSERR
            Dim i As Integer
            Dim rc As Wave.MMSYSERR

            Dim wf As New Wave.WAVEFORMATEX

            mintCompression = intCompression
            mobjArrayList = objArrayList
            m_numBlocks = objArrayList.Count


            ' Format tag 1 is PCM. With 8000 samples per second, one channel and 8 bits, the lines
            ' below give 8000 * 1 * 8 / 8 = 8000 bytes per second and a block align of 8 * 1 / 8 =
            ' 1 byte.
            wf.wFormatTag = 1    '<<<<<<< KEEP IT Like This
            wf.wBitsPerSample = 8
            wf.nChannels = 1

            wf.nSamplesPerSec = 8000

            wf.nAvgBytesPerSec = Fix(((wf.nSamplesPerSec * wf.nChannels * wf.wBitsPerSample) / 8))
            wf.nBlockAlign = Fix(((wf.wBitsPerSample * wf.nChannels) / 8))


            ' Device 0 is the first output device. Flag 65536 tells winmm to post its messages to
            ' the hwnd window, which is how SoundMessageWindow learns of open and done events.
            rc = waveOutOpen(m_hwo, 0, wf, hwnd, 0, _
                65536)
            If rc <> Wave.MMSYSERR.NOERROR Then Return rc

            ' Try to create 2 buffers for double buffering
            m_whdr(0) = New Wave.WAVEHDR
            m_whdr(1) = New Wave.WAVEHDR

            m_readBlock = curBlock
            ' Picks the header matching the start block's parity; for example, curBlock 3 gives (3
            ' + 2) Mod 2 = 1, so LoadBuffer's (m_curBlock + 1) Mod 2 then fills header 0.
            i = ((curBlock + 2) Mod 2)

            rc = ReadBuffer(i)
            If rc <> Wave.MMSYSERR.NOERROR Then Return rc

            rc = waveOutWrite(m_hwo, m_whdr(i), _
                Marshal.SizeOf(m_whdr(i)))
            If rc <> Wave.MMSYSERR.NOERROR Then Return rc
            ' Set only after the first block is queued, so a failed start leaves the previous
            ' count.
            m_curBlock = curBlock
            Return Wave.MMSYSERR.NOERROR

        End Function
        Protected Function ReadBuffer(ByVal bufIndex As Integer) As Wave.MMSYSERR
            Dim rc As Wave.MMSYSERR
            ' Reading past the end of the list returns GENERROR instead of indexing a missing
            ' item.
            If (m_readBlock >= mobjArrayList.Count) Then Return Wave.MMSYSERR.GENERROR
            rc = m_whdr(bufIndex).Read(mobjArrayList(m_readBlock), 32768, mintCompression)
            If rc <> Wave.MMSYSERR.NOERROR Then Return rc
            m_readBlock = m_readBlock + 1
            ' Bit 2 is the prepared flag, so a header that is already prepared is reused without
            ' being prepared again.
            If ((m_whdr(bufIndex).dwFlags And 2) = 0) Then
                Return waveOutPrepareHeader(m_hwo, m_whdr(bufIndex), Marshal.SizeOf(m_whdr(bufIndex)))
            Else
                Return Wave.MMSYSERR.NOERROR
            End If
        End Function
        Public Function Block() As Integer
            ' Index of the last block read into a header.
            Return m_readBlock - 1

        End Function
        Public Sub LoadBuffer()
            Dim i As Integer
            If m_hwo.ToInt32 <> IntPtr.Zero.ToInt32 Then
                i = ((m_curBlock + 1) Mod 2)
                ' Locking the header stops StopPlay from unpreparing and disposing it while it is
                ' being refilled.
                SyncLock m_whdr(i)

                    ' Read and enqueue next part.
                    If m_readBlock < m_numBlocks Then
                        ReadBuffer(i)

                        ' Add the block back to the driver
                        waveOutWrite(m_hwo, m_whdr(i), Marshal.SizeOf(m_whdr(i)))
                    End If
                End SyncLock
            End If

        End Sub
        Public Function BlockDone() As Integer
            m_curBlock = m_curBlock + 1
            ' A nonzero return tells the window to keep loading. For example, with three blocks
            ' started at 0, done messages move the count to 1 and 2 and return header lengths; the
            ' third reaches 3, stops playback, raises Done and returns 0.
            If m_curBlock < m_numBlocks Then
                Return m_whdr(m_curBlock Mod 2).dwBufferLength
            ElseIf (m_curBlock = m_numBlocks) Then
                '+++++ The playing is over 
                StopPlay()
                RaiseEvent Done()
                Return 0
            End If
        End Function
        Public Sub StopPlay()
            Dim i As Integer
            ' Reset hands queued headers back from the driver so they can be unprepared before
            ' disposal. Clearing m_hwo afterwards makes LoadBuffer do nothing.
            waveOutReset(m_hwo)
            For i = 0 To 1
                If Not m_whdr(i) Is Nothing Then
                    SyncLock m_whdr(i)
                        If m_hwo.ToInt32 <> IntPtr.Zero.ToInt32 Then waveOutUnprepareHeader(m_hwo, m_whdr(i), Marshal.SizeOf(m_whdr(i)))
                        m_whdr(i).Dispose()
                        m_whdr(i) = Nothing
                    End SyncLock
                End If
            Next i
            If m_hwo.ToInt32 <> IntPtr.Zero.ToInt32 Then waveOutClose(m_hwo)
            m_hwo = IntPtr.Zero
        End Sub
        Public Sub Pause()
            waveOutPause(m_hwo)
        End Sub
        Public Sub Unpause()
            waveOutRestart(m_hwo)
        End Sub
        Public Sub Dispose() Implements System.IDisposable.Dispose
            StopPlay()
        End Sub
    End Class

    Protected Declare Function waveOutGetNumDevs Lib "winmm.dll" () As Integer
    Private Declare Function waveOutOpen Lib "winmm.dll" (ByRef phwo As IntPtr, ByVal uDeviceID As Integer, ByVal pwfx As Wave.WAVEFORMATEX, ByVal dwCallback As IntPtr, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Wave.MMSYSERR
    Private Declare Function waveOutPrepareHeader Lib "winmm.dll" (ByVal hwo As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR
    Private Declare Function waveOutWrite Lib "winmm.dll" (ByVal hwo As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR
    Private Declare Function waveOutUnprepareHeader Lib "winmm.dll" (ByVal hwo As IntPtr, ByVal pwh As Wave.WAVEHDR, ByVal cbwh As Integer) As Wave.MMSYSERR


    Protected Declare Function waveOutClose Lib "winmm.dll" (ByVal hwo As IntPtr) As Wave.MMSYSERR
    Protected Declare Function waveOutReset Lib "winmm.dll" (ByVal hwo As IntPtr) As Wave.MMSYSERR
    Protected Declare Function waveOutPause Lib "winmm.dll" (ByVal hwo As IntPtr) As Wave.MMSYSERR
    Protected Declare Function waveOutRestart Lib "winmm.dll" (ByVal hwo As IntPtr) As Wave.MMSYSERR

    Protected m_msgWindow As SoundMessageWindow = Nothing
    Protected WithEvents m_file As WaveFile = Nothing
    Public Class SoundMessageWindow
        Inherits Form


        Public Const MM_WOM_OPEN As Integer = 955
        Public Const MM_WOM_CLOSE As Integer = 956
        Public Const MM_WOM_DONE As Integer = 957
        Protected m_wo As WaveOut = Nothing
        Protected WithEvents mobjTimer As Timer

        Public Sub New(ByVal wo As WaveOut)
            m_wo = wo
            mobjTimer = New Timer
            mobjTimer.Interval = 50

        End Sub
        Protected Overrides Sub WndProc(ByRef msg As Message)
            Dim i As Integer
            Select Case msg.Msg
                Case MM_WOM_OPEN
                    ' Opening the device starts the timer, whose first tick queues a second block
                    ' alongside the one Play queued.
                    mobjTimer.Start()
                Case MM_WOM_DONE
                    i = m_wo.BlockDone()
                    ' Zero means playback has ended, so the timer stays stopped.
                    If (i <> 0) Then
                        mobjTimer.Interval = 50
                        mobjTimer.Start()
                    End If
                Case Else
                    'nothing to do
            End Select
            MyBase.WndProc(msg)
        End Sub
        Private Sub mobjTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjTimer.Tick
            ' Stopping first gives one LoadBuffer call per start. This Forms timer ticks on the
            ' same thread as WndProc.
            mobjTimer.Stop()
            m_wo.LoadBuffer()
        End Sub
    End Class

    Public Function Block() As Integer
        ' Steps back one more than WaveFile.Block and clamps at 0; for example, when m_readBlock
        ' is 5, the inner call gives 4 and this returns 3.
        Block = IIf(m_file.Block > 0, m_file.Block - 1, 0)
    End Function
    Public Function NumDevices() As Integer
        NumDevices = waveOutGetNumDevs()
    End Function
    Public Sub Pause()
        m_file.Pause()
    End Sub
    Public Sub Unpause()
        m_file.Unpause()
    End Sub
    Public Function Play(ByVal objArrayList As System.Collections.ArrayList, ByVal intBlock As Integer, Optional ByVal intCompression As Integer = 1) As Boolean
        ' Returns True when the device could not be opened or the first block could not be queued,
        ' and False on success. Reading Handle creates the window's handle if it does not exist
        ' yet.
        Play = Not (m_file.Play(objArrayList, intCompression, m_msgWindow.Handle, intBlock) = Wave.MMSYSERR.NOERROR)

    End Function
    Public Sub LoadBuffer()
        m_file.LoadBuffer()
    End Sub
    Public Function BlockDone() As Integer
        BlockDone = m_file.BlockDone()
    End Function
    Public Sub New()
        m_msgWindow = New SoundMessageWindow(Me)
        m_file = New WaveFile
    End Sub

    ''' <summary>
    ''' Forwards the end of playback to this object's listeners.
    ''' </summary>
    Private Sub m_file_Done() Handles m_file.Done
        RaiseEvent Done()
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Disposes the window and the WaveFile; the WaveFile's Dispose stops playback and closes
        ' the device.
        If Not (m_msgWindow Is Nothing) Then m_msgWindow.Dispose()
        If Not (m_file Is Nothing) Then m_file.Dispose()
    End Sub
End Class
