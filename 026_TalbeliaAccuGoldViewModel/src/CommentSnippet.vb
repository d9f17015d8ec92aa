''' <summary>
''' Builds a template of labelled comment lines and decides whether a comment may still take that
''' template. Print joins every label, each followed by CRLF, in a fixed order. CanAppend returns
''' False once a comment already contains any one label. For example, "Time (s): 3" yields False, so
''' the template is added at most once.
''' </summary>
Public Structure CommentSnippet
    Public Const LineEnding As String = vbCrLf
    Public Const Location As String = "Location: "
    Public Const Generator As String = "Generator: "
    Public Const SensorPosition As String = "Sensor position: "
    Public Const Kvp = "kVp: "
    Public Const mAmAs = "mA/mAs: "
    Public Const Time = "Time (s): "
    Public Const SDD = "SDD (cm): "
    Public Const Filt = "Filt: "
    Public Const Mode = "Mode: "
    Public Const Notes = "Notes: "
    Public Shared Function Print()
        Return Location & LineEnding & Generator & LineEnding & SensorPosition & LineEnding & Kvp & LineEnding & mAmAs & LineEnding & Time & LineEnding &
            SDD & LineEnding & Filt & LineEnding & Mode & LineEnding & Notes & LineEnding
    End Function

    ''' <summary>
    ''' Matching is a case-sensitive substring test that includes the trailing ": ", so "time (s) 3"
    ''' still returns True.
    ''' </summary>
    Public Shared Function CanAppend(comment As String) As Boolean
        If comment.Contains(Location) OrElse comment.Contains(Generator) OrElse comment.Contains(SensorPosition) OrElse comment.Contains(Kvp) OrElse comment.Contains(mAmAs) OrElse
            comment.Contains(Time) OrElse comment.Contains(SDD) OrElse comment.Contains(Filt) OrElse comment.Contains(Mode) OrElse comment.Contains(Notes) Then
            Return False
        Else
            Return True
        End If
    End Function

End Structure
