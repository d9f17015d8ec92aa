Imports System.Xml.Linq

''' <summary>
''' Writes a trial state as a small XML element and reads it back.
''' </summary>
Public Class TrialModeSerializer

    Public Function Serialize(trialMode As IAmATrialMode) As String
        If trialMode Is Nothing Then Throw New ArgumentNullException(NameOf(trialMode))
        Return New XElement("TrialMode",
                            New XAttribute("MeasurementsRemainingCount", trialMode.MeasurementsRemainingCount),
                            New XAttribute("IsTrialModeActive", trialMode.IsTrialModeActive),
                            New XAttribute("IsTemporary", trialMode.IsTemporary)).ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Throws XmlException, FormatException or ArgumentNullException on text it did not write.
    ''' </summary>
    Public Function Deserialize(text As String) As IAmATrialMode
        Dim element = XElement.Parse(text)
        Return New StoredTrialMode(CType(element.Attribute("MeasurementsRemainingCount"), Integer),
                                   CType(element.Attribute("IsTrialModeActive"), Boolean),
                                   CType(element.Attribute("IsTemporary"), Boolean))
    End Function
End Class
