''' <summary>
''' Holds the target of a delayed write to a SAP Business One form field: callers set FormUID,
''' ItemUID, optionally ColUID and RowUID, Val and DelayBeforeSet, then call SetVal, which waits and
''' writes the text.
''' </summary>
Public Class clsAsynchronous

    Public SBOforms As SAPbouiCOM.Forms = SBOTools.SBOforms
    Public FormUID, ItemUID, ColUID As String
    Public RowUID As Integer
    Public Val As String
    Public DelayBeforeSet As Long

    Sub New()
        FormUID = ""
        ItemUID = ""
        ColUID = ""
        RowUID = 0
        Val = ""
        DelayBeforeSet = 0
    End Sub

    Public Sub SetVal()
        Try
            ' DelayBeforeSet is in milliseconds, and zero skips the wait.
            If DelayBeforeSet <> 0 Then System.Threading.Thread.Sleep(DelayBeforeSet)
            ' A non-empty ColUID means the item is a matrix and RowUID selects the cell's row;
            ' otherwise the item itself must be an EditText.
            If ColUID <> "" Then
                DirectCast(DirectCast(SBOforms.Item(FormUID).Items.Item(ItemUID).Specific, SAPbouiCOM.Matrix).Columns.Item(ColUID).Cells.Item(RowUID).Specific, SAPbouiCOM.EditText).Value = Val
            Else
                DirectCast(SBOforms.Item(FormUID).Items.Item(ItemUID).Specific, SAPbouiCOM.EditText).Value = Val
            End If
        Catch ex As Exception
            ' Any failure, such as a missing form or item or a failed cast, is reported on the
            ' status bar instead of being thrown.
            SBOTools.SetStatusBarMessage("Asynchronous SetVal Exception : " & ex.Message & " Stacktrace=" & ex.StackTrace & " FormUID=" & FormUID & ", ItemUID=" & ItemUID & " ColUID=" & ColUID & ", RowUID=" & RowUID.ToString, SAPbouiCOM.BoMessageTime.bmt_Medium, True)
        End Try
    End Sub

End Class
