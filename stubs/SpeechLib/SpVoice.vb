' Stand-in for SAPI's COM voice (SpeechLib.SpVoice), which can't be had here: it speaks nothing
' and writes a line to standard output for each call, so a run shows what was read.
' It speaks at once, so its completion event (see stubs/kernel32) is always set.
Public Enum SpeechVoiceSpeakFlags
    SVSFDefault = 0
    SVSFlagsAsync = 1
    SVSFPurgeBeforeSpeak = 2
End Enum

Public Class SpVoice
    Public Property Rate As Integer

    Public Sub Speak(ByVal Text As String, Optional ByVal Flags As SpeechVoiceSpeakFlags = SpeechVoiceSpeakFlags.SVSFDefault)
        Console.WriteLine("Speak ({0}, rate {1}): {2}", Flags, Rate, Text)
    End Sub

    Public Sub Pause()
        Console.WriteLine("Pause")
    End Sub

    Public Sub [Resume]()
        Console.WriteLine("Resume")
    End Sub

    Public Function SpeakCompleteEvent() As Integer
        Return 1
    End Function
End Class
