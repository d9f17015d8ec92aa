' Holds the labels of a structured comment template and builds the blank template from them for
' the comments view model.
Namespace Shell
    Public Structure CommentSnippet
        Public Shared LineEnding = vbCrLf
        Public Shared Location = "Location: "
        Public Shared Generator = "Generator: "
        Public Shared SensorPosition = "Sensor position: "
        Public Shared Kvp = "kVp: "
        Public Shared mAmAs = "mA/mAs: "
        Public Shared Time = "Time (s): "
        Public Shared SDD = "SDD (cm): "
        Public Shared Filt = "Filt: "
        Public Shared Mode = "Mode: "
        Public Shared Notes = "Notes: "
        ''' <summary>
        ''' Joins the ten labels in order, each followed by CR LF, so "Location: " stands on the
        ''' first line and the result ends with "Notes: " plus a line break; CanAppendSnippet looks
        ''' for these same labels.
        ''' </summary>
        Public Shared Function Print()
            Return Location +
                LineEnding +
                Generator +
                LineEnding +
                SensorPosition +
                LineEnding +
                Kvp +
                LineEnding +
                mAmAs +
                LineEnding +
                Time +
                LineEnding +
                SDD +
                LineEnding +
                Filt +
                LineEnding +
                Mode +
                LineEnding +
                Notes +
                LineEnding
        End Function
    End Structure
End Namespace
