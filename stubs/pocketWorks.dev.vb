' Stand-in for the maker's device library pocketWorks.dev: Audio (voice note recorder and player;
' microphone and speaker are a device, so the recorder leaves a WAV of silence and the player only
' waits for the WAV's length), License (the licence check: no key ever registers) and ScreenMode
' (the device's screen orientation: a no-op here). Called members only.

Imports System.IO

Namespace pocketWorks.dev.Audio

    ''' <summary>
    ''' The recording formats; the name reads sample rate in kHz, bits per sample, channels
    ''' (PCM11_08_08: 11025 Hz, 8 bit, mono).
    ''' </summary>
    Public Enum SoundFormats
        PCM11_08_08
    End Enum

    ''' <summary>
    ''' Records a voice note into a stream. There is no microphone here: the recording is silence,
    ''' written as a PCM WAV file holding the time recorded.
    ''' </summary>
    Public Class Recorder

#Region "Vars"

        Private WithEvents tmrDone As New System.Windows.Forms.Timer
        Private swElapsed As New System.Diagnostics.Stopwatch
        Private stWave As Stream
        Private iSeconds As Integer
        Private sfFormat As SoundFormats
        Private boolRecording As Boolean = False

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised on the UI thread when the recording has ended (time up or Stop) and the WAV is in
        ''' the stream.
        ''' </summary>
        Public Event DoneRecording(ByVal sender As Object, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

#End Region

#Region "Properties"

        ''' <summary>
        ''' True from RecordFor until the recording ends.
        ''' </summary>
        Public ReadOnly Property Recording() As Boolean
            Get
                Return boolRecording
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Starts a recording of at most iSeconds seconds into stWave (written from its current
        ''' position when the recording ends).
        ''' </summary>
        Public Sub RecordFor(ByVal stWave As Stream, ByVal iSeconds As Integer, ByVal sfFormat As SoundFormats)
            Me.stWave = stWave
            Me.iSeconds = iSeconds
            Me.sfFormat = sfFormat
            boolRecording = True
            swElapsed.Reset()
            swElapsed.Start()
            tmrDone.Interval = Math.Max(1, iSeconds * 1000)
            tmrDone.Enabled = True
        End Sub

        ''' <summary>
        ''' Ends a running recording early; the WAV then holds the time recorded so far.
        ''' </summary>
        Public Sub [Stop]()
            If boolRecording Then FinishRecording()
        End Sub

        Private Sub tmrDone_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDone.Tick
            FinishRecording()
        End Sub

        ''' <summary>
        ''' Writes the WAV of the recorded length and raises DoneRecording.
        ''' </summary>
        Private Sub FinishRecording()
            Dim dblSeconds As Double

            tmrDone.Enabled = False
            swElapsed.Stop()
            boolRecording = False

            dblSeconds = Math.Min(swElapsed.Elapsed.TotalSeconds, iSeconds)
            WriteWave(stWave, sfFormat, dblSeconds)
            stWave = Nothing

            RaiseEvent DoneRecording(Me, IntPtr.Zero, IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' Writes a RIFF/WAVE file (fmt and data chunk) of dblSeconds of silence in the format.
        ''' </summary>
        Private Shared Sub WriteWave(ByVal stWave As Stream, ByVal sfFormat As SoundFormats, ByVal dblSeconds As Double)
            Dim iRate, iBits, iChannels As Integer
            Dim iBlockAlign, iDataLength, iPad As Integer
            Dim bytSilence As Byte
            Dim msWave As New MemoryStream
            Dim bwWave As New BinaryWriter(msWave)

            Select Case sfFormat
                Case SoundFormats.PCM11_08_08
                    iRate = 11025
                    iBits = 8
                    iChannels = 1
            End Select
            iBlockAlign = iChannels * (iBits \ 8)
            iDataLength = CInt(Math.Floor(dblSeconds * iRate)) * iBlockAlign
            ' RIFF chunks have an even length: an odd data chunk gets a pad byte.
            iPad = iDataLength Mod 2
            ' Silence is the middle value of unsigned 8-bit samples.
            bytSilence = 128

            bwWave.Write(System.Text.Encoding.ASCII.GetBytes("RIFF"))
            bwWave.Write(4 + (8 + 16) + (8 + iDataLength + iPad))
            bwWave.Write(System.Text.Encoding.ASCII.GetBytes("WAVE"))
            bwWave.Write(System.Text.Encoding.ASCII.GetBytes("fmt "))
            bwWave.Write(16)
            bwWave.Write(CShort(1))                     ' PCM
            bwWave.Write(CShort(iChannels))
            bwWave.Write(iRate)
            bwWave.Write(iRate * iBlockAlign)           ' bytes per second
            bwWave.Write(CShort(iBlockAlign))
            bwWave.Write(CShort(iBits))
            bwWave.Write(System.Text.Encoding.ASCII.GetBytes("data"))
            bwWave.Write(iDataLength)
            bwWave.Flush()
            For i As Integer = 1 To iDataLength + iPad
                msWave.WriteByte(bytSilence)
            Next

            msWave.WriteTo(stWave)
            stWave.Flush()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Plays a WAV file held in a stream. There is no speaker here: playing takes the WAV's length
    ''' and makes no sound.
    ''' </summary>
    Public Class Player

#Region "Vars"

        Private WithEvents tmrDone As New System.Windows.Forms.Timer
        Private boolPlaying As Boolean = False

#End Region

#Region "Events"

        ''' <summary>
        ''' Raised on the UI thread when playing has ended (end of the sound or Stop).
        ''' </summary>
        Public Event DonePlaying(ByVal sender As Object, ByVal wParam As IntPtr, ByVal lParam As IntPtr)

#End Region

#Region "Properties"

        ''' <summary>
        ''' True from Play/PlayMem until the sound has ended.
        ''' </summary>
        Public ReadOnly Property Playing() As Boolean
            Get
                Return boolPlaying
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Plays the WAV file held in stWave, read from its start.
        ''' </summary>
        Public Sub Play(ByVal stWave As Stream)
            tmrDone.Enabled = False
            boolPlaying = True
            tmrDone.Interval = Math.Max(1, WaveLength(stWave))
            tmrDone.Enabled = True
        End Sub

        ''' <summary>
        ''' Plays the WAV file held in a memory stream.
        ''' </summary>
        Public Sub PlayMem(ByVal stWave As Stream)
            Play(stWave)
        End Sub

        ''' <summary>
        ''' Ends playing early; DonePlaying follows.
        ''' </summary>
        Public Sub [Stop]()
            If boolPlaying Then FinishPlaying()
        End Sub

        Private Sub tmrDone_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDone.Tick
            FinishPlaying()
        End Sub

        Private Sub FinishPlaying()
            tmrDone.Enabled = False
            boolPlaying = False
            RaiseEvent DonePlaying(Me, IntPtr.Zero, IntPtr.Zero)
        End Sub

        ''' <summary>
        ''' The playing time of a RIFF/WAVE file in milliseconds: the data chunk's length divided by
        ''' the bytes per second of the fmt chunk. 0 if the stream holds no such file.
        ''' </summary>
        Private Shared Function WaveLength(ByVal stWave As Stream) As Integer
            Dim bytWave() As Byte
            Dim msWave As New MemoryStream
            Dim iPos, iChunkLength, iBytesPerSecond, iDataLength As Integer
            Dim strChunk As String

            If stWave.CanSeek Then stWave.Position = 0
            stWave.CopyTo(msWave)
            bytWave = msWave.ToArray()

            If bytWave.Length < 12 Then Return 0
            If System.Text.Encoding.ASCII.GetString(bytWave, 0, 4) <> "RIFF" OrElse _
               System.Text.Encoding.ASCII.GetString(bytWave, 8, 4) <> "WAVE" Then Return 0

            iPos = 12
            While iPos + 8 <= bytWave.Length
                strChunk = System.Text.Encoding.ASCII.GetString(bytWave, iPos, 4)
                iChunkLength = BitConverter.ToInt32(bytWave, iPos + 4)
                If strChunk = "fmt " AndAlso iPos + 16 <= bytWave.Length - 4 Then
                    iBytesPerSecond = BitConverter.ToInt32(bytWave, iPos + 16)
                ElseIf strChunk = "data" Then
                    iDataLength = Math.Min(iChunkLength, bytWave.Length - iPos - 8)
                End If
                iPos += 8 + iChunkLength + (iChunkLength Mod 2)
            End While

            If iBytesPerSecond <= 0 Then Return 0
            Return CInt(CLng(iDataLength) * 1000 \ iBytesPerSecond)
        End Function

#End Region

    End Class

End Namespace

Namespace pocketWorks.dev

    ''' <summary>
    ''' The program's licence. The check stays in force: the program is never registered and no
    ''' key is accepted.
    ''' </summary>
    Public Class License

#Region "Properties"

        ''' <summary>
        ''' Whether a valid licence key is registered: never.
        ''' </summary>
        Public ReadOnly Property REGISTERED() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The device owner's name: the name of the logged-in user.
        ''' </summary>
        Public ReadOnly Property OWNER_NAME() As String
            Get
                Return Environment.UserName
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Tries to register a licence key; every key is refused.
        ''' </summary>
        Public Function Register(ByVal strKey As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Removes a registration; there is none to remove.
        ''' </summary>
        Public Sub UnRegister()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The device's screen mode (0 = portrait). A desktop window has no screen rotation, so
    ''' changing the mode does nothing.
    ''' </summary>
    Public Class ScreenMode

#Region "Methods"

        Public Sub ChangeMode(ByVal Mode As Integer)
        End Sub

#End Region

    End Class

End Namespace
