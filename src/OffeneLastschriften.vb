''' <summary>
''' Grid binds by FieldName, so data rows need empName, betrag, zweck etc.
''' </summary>
Public Class OffeneLastschriften

End Class
