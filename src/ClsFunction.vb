''' <summary>
''' Helpers for web pages: they fill a DropDownList from a DataTable and pick its selected entry,
''' turn DBNull fields into empty strings or zero, double single quotes for SQL text, format a date
''' as month / day / year, and show a browser alert. AddDataTableIntoCbo calls AddFieldDataInCbo to
''' insert its "All" entry at index 0, which moves every bound item down by one.
''' </summary>
Public Class ClsFunction

    Public Enum _TypeList
        Index = 0
        Value = 1
    End Enum

    Public Sub AddDataTableIntoCbo(ByVal Dt As DataTable, ByRef Cbo As System.Web.UI.WebControls.DropDownList, ByVal TxtField As String, ByVal IDField As String, ByVal List As String, Optional ByVal AddAll As Boolean = False, Optional ByVal TypeList As _TypeList = _TypeList.Index)
        Cbo.Items.Clear()
        Cbo.DataTextField = TxtField
        Cbo.DataValueField = IDField
        Cbo.DataSource = Dt
        Cbo.DataBind()
        If AddAll Then
            ' The entry has value "-1" and is inserted without changing the selection, so the
            ' selection step below decides what is shown.
            Call AddFieldDataInCbo(Cbo, "--  All --", "-1", 0, False)
        End If
        If Cbo.Items.Count > 0 Then
            ' OrElse keeps a non-numeric List out of the numeric comparison; "-1" or any lower
            ' number skips selection entirely.
            If Not IsNumeric(List) OrElse List > -1 Then
                Select Case TypeList
                    Case _TypeList.Index
                        ' With AddAll set, index 0 is the "All" entry, so index 1 selects the
                        ' first bound row.
                        Cbo.SelectedIndex = List
                    Case _TypeList.Value
                        Cbo.SelectedValue = List
                End Select
            End If
        End If
    End Sub

    Public Sub AddFieldDataInCbo(ByRef Cbo As System.Web.UI.WebControls.DropDownList, ByVal TxtField As String, ByVal Id As String, ByVal Pos As Integer, ByVal SetFirst As Boolean)
        Cbo.Items.Insert(Pos, TxtField)
        Cbo.Items(Pos).Value = Id
        If SetFirst = True Then
            Cbo.SelectedIndex = 0
        End If
    End Sub

    Public Function CheckNull(ByVal Dr As DataRow, ByVal Field As String) As String
        If IsDBNull(Dr.Item(Field)) = True Then
            CheckNull = ""
        Else
            CheckNull = CStr(Dr.Item(Field))
        End If
    End Function

    Public Function CheckNull(ByVal dt As DataTable, ByVal Row As Integer, ByVal Field As String) As String
        If IsDBNull(dt.Rows(Row).Item(Field)) = True Then
            Return ""
        ElseIf IsNumeric(dt.Rows(Row).Item(Field)) Then
            ' Numeric values get group separators and two decimals, e.g. 1234.5 gives "1,234.50";
            ' the other CheckNull overloads do no formatting.
            Return Format(dt.Rows(Row).Item(Field), "#,##0.00")
        Else
            Return CStr(dt.Rows(Row).Item(Field))
        End If
    End Function


    Public Function CheckNull(ByVal iObject As Object) As Decimal
        If IsDBNull(iObject) = True Then
            Return 0
        Else
            Return CDec(iObject)
        End If
    End Function

    Public Function CheckNull1(ByVal dt As DataTable, ByVal Row As String, ByVal field As String) As String
        If IsDBNull(dt.Rows(CInt(Row)).Item(field)) = True Then
            Return ""
        Else
            Return CStr(dt.Rows(CInt(Row)).Item(field))
        End If
    End Function

    Public Shared Function Check_For_Insert(ByVal Str As String) As String
        Str = Str.Replace("'", "''")
        Return Str
    End Function
    Public Function CheckDate(ByVal iDate As Date) As String
        Dim iYear As Integer = iDate.Year
        If iYear > 2500 Then
            iYear = iYear - 543
        End If
        ' Month and day are padded to two digits, so the 7th of March gives "03 / 07 / " followed
        ' by the year.
        Return Format(iDate.Month, "00") & " / " & _
                Format(iDate.Day, "00") & " / " & CStr(iYear)
    End Function

    Public Sub MessageBox(ByVal msg As String, ByVal page As Object)
        ' page is late-bound, so it needs a RegisterClientScriptBlock(key, script) method at run
        ' time; JavaScriptStringEncode keeps quotes in msg from ending the single-quoted alert
        ' string.
        page.RegisterClientScriptBlock("OnLoad", "<SCRIPT>alert('" & System.Web.HttpUtility.JavaScriptStringEncode(msg) & "');</SCRIPT>")
    End Sub

End Class
