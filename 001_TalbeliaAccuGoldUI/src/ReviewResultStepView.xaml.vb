''' <summary>
''' Has no members, so the view's behaviour comes from its markup alone.
''' </summary>
Public Class ReviewResultStepView

End Class
