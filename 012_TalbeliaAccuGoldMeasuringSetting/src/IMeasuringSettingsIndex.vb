' Declares an asynchronous store of measuring settings sets, which are added or updated, listed in
' full, and deleted by Guid.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Threading.Tasks

Public Interface IMeasuringSettingsIndex

    Function Initialize() As Task

    Function AddOrUpdate(measuringSettings As MeasuringSettingsSet) As Task

    Function GetAll() As Task(Of IEnumerable(Of MeasuringSettingsSet))

    Function Delete(id As Guid) As Task

End Interface
