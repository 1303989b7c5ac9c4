Imports System.Data.OleDb

''' <summary>
''' Holds one setup's native and user result choices. Both lists are saved to FMRResultsDefinition
''' under OwnerTestID and OwnerSetupNumber, and a UserResultFlag column tells the two kinds of row
''' apart.
''' </summary>
Public Class clsResultsDefinition

    '/// DataBase Info
    Private DBPtr As OleDbConnection    'database pointer, points to db when active
    Private Const MainTable As String = "FMRResultsDefinition"

    Private Const ErrModID As String = "clsResultsDefinition: "

    Public OwnerTestID As String
    Public OwnerSetupNumber As Short

    '/// Storeage for native results that come automatically back from the spectrometer
    '///    and user added results that come from the results processing
    Private NRDict As New Dictionary(Of String, NatResultItem)

    Public NativeResults As New List(Of NatResultItem)


    '/// Storeage for available result types
    Public ResultTypes As New Dictionary(Of String, RsltType)

    '/// Storage for user added results
    Public UserResults As New List(Of UsrResultItem)

    ''' <summary>
    ''' A handler may rewrite ParamValue in place and clear rtnValidFlag. If no handler is attached,
    ''' every parameter counts as valid.
    ''' </summary>
    Public Event ValidateParameter(ByRef rsltType As String, ByRef ParamValue As String, ByRef rtnValidFlag As Boolean)

    '/// Register available results from the spectrometer and user results
    '///  that are added by the user
    Public Function RegisterNativeResult(ByRef rsltname As String, _
                                         Optional ByRef rsltTypeDesc As String = "", _
                                         Optional ByRef rsltOptional As Boolean = True) As Boolean

        Dim Rslt As New NatResultItem

        Rslt.Name = rsltname
        Rslt.Enable = True
        Rslt.Descr = rsltTypeDesc
        Rslt.Opt = rsltOptional
        ' Only NativeResults is updated here. Call RebuildNRDict after registering so that
        ' AddNativeResult and NativeResultsEnabled can find the new name.
        NativeResults.Add(Rslt)

        Return True
    End Function
    Public Function RegisterResultType(ByRef rsltType As String, _
                                       ByRef rsltTypeDesc As String, _
                                       ByVal ParamArray ResultTypeItems() As String) As Boolean
        Dim Rslt As New RsltType

        Rslt.TypeName = rsltType
        Rslt.Descr = rsltTypeDesc
        ' With no ResultTypeItems, UBound is -1 and RsList stays empty. A user result of that type
        ' is then reported under its prefix alone.
        For i = 0 To UBound(ResultTypeItems)
            Rslt.RsList.Add(ResultTypeItems(i))
        Next
        ' A type name that is already registered makes Dictionary.Add throw.
        ResultTypes.Add(rsltType, Rslt)
        Return True

    End Function

    '///  Typically when the spectrometer is reading ResultTypes
    '///  we will rebuild this listing and it will be used to
    '///  tell the user what spectrometer native results are possible
    Public Sub RegisterResults(ByRef colResultNames As List(Of Quasi97.ResultName))
        Dim i As Integer
        Dim j As Integer
        Dim ResName As Quasi97.ResultName
        Dim ResultName As String
        Dim nri As NatResultItem
        Dim subnames As List(Of String)
        Dim ut As RsltType
        Try
            ' The caller's list is emptied first, so it always ends up holding only this setup's
            ' names.
            colResultNames.Clear()
            '//  group native results
            For Each nri In NativeResults
                If nri.Enable = True Then
                    ResultName = nri.Name
                    ResName = New Quasi97.ResultName(ResultName)
                    colResultNames.Add(ResName)
                End If
            Next
            '//  group user results
            For i = 0 To UserResults.Count - 1
                If UserResults(i).Enable Then
                    '//  tst for some kind of subresults
                    ut = ResultTypes(UserResults(i).ResultType)
                    subnames = ut.RsList
                    If subnames.Count > 0 Then
                        For j = 0 To subnames.Count - 1
                            ResultName = subnames(j)
                            ' One name is made per sub-result. For example, prefix "Peak" with
                            ' RsList {"Freq","Width"} gives "Peak Freq" and "Peak Width".
                            colResultNames.Add(New Quasi97.ResultName(UserResults(i).Prefix + " " + ResultName))
                        Next
                    Else
                        colResultNames.Add(New Quasi97.ResultName(UserResults(i).Prefix))
                    End If
                End If
            Next
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RegisterResults")
        End Try
    End Sub

    '/// need to call this before attempting to fill the information NativeResults
    '/// BUT NOT if we have just read it from the database.
    Public Sub RebuildNRDict()
        Dim nri As NatResultItem

        ' The dictionary is keyed by name, so a name registered twice makes Add throw.
        NRDict.Clear()
        For Each nri In NativeResults
            NRDict.Add(nri.Name, nri)
        Next
    End Sub

    Public Function AddNativeResult(ByRef rslt As Quasi97.ResultNet, _
                                   ByVal RsltName As String, _
                                   ByVal rsltValue As String, _
                                   ByVal Cycle As Short) As Integer
        Dim nri As NatResultItem
        Dim rstname As String

        '/// sanity check, exit on not found
        If NRDict.ContainsKey(RsltName) = False Then Return -1

        '/// add to Results List
        nri = NRDict(RsltName)
        If nri.Enable = True Then
            rstname = RsltName
        ElseIf nri.Opt = False Then       '/// default to error 
            ' A disabled result that is not optional is still passed on, but with an empty name
            ' instead of being dropped. Only a disabled optional result returns -1 below.
            rstname = ""
        Else
            Return -1
        End If
        Return rslt.AddResult(rstname, rsltValue, Cycle)

    End Function


    Public Sub TrimResults(ByRef rslt As Quasi97.ResultNet)
        Dim j As Integer
        Dim dt As DataTable
        j = 0
        dt = rslt.Results
        ' A While loop is used because RemoveAt shifts the later rows down, so j only moves on
        ' when a row is kept. For example, rows "", "", "A" remove index 0 twice and then keep
        ' "A".
        While j <= dt.Rows.Count - 1
            If dt.Rows(j)(0).ToString = "" Then
                dt.Rows.RemoveAt(j)
            Else
                j = j + 1
            End If
        End While
    End Sub

    '/// Restore setup parameters from database
    Public Sub RestoreParameters()
        Dim rdr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim rsi As UsrResultItem
        Dim nri As NatResultItem

        ' In VB a Nothing string equals "", so an unset test ID is rejected as well.
        If (OwnerTestID = "") Or (OwnerSetupNumber < 1) Then
            MyMesgBox("setup number is not set yet", MsgBoxStyle.Critical, "FMRApp")
            Exit Sub
        End If

        If DBPtr Is Nothing Then Exit Sub
        Try
            '/// Prepare input data
            DBPtr.Open()
            cmd = New OleDbCommand("SELECT * FROM FMRResultsDefinition WHERE TestID= ?" + _
                                   " AND Setup=?" + _
                                   " AND UserResultFlag=True" + _
                                   " ORDER BY SortIDX", _
                                   DBPtr)
            ' OLE DB parameters are matched by position, not by name, so they must be added in the
            ' same order as the ? marks.
            cmd.Parameters.AddWithValue("@TestID", Me.OwnerTestID)
            cmd.Parameters.AddWithValue("@Setup", CInt(Me.OwnerSetupNumber))

            rdr = cmd.ExecuteReader()

            '/// restore user defined results -- all key information comes from the database
            '///  here, nothing pre-exists
            UserResults.Clear()
            While rdr.Read
                rsi = New UsrResultItem

                rsi.Prefix = CStr(rdr("ResultName"))
                rsi.Enable = CBool(rdr("Enable"))
                rsi.ResultType = CStr(rdr("ResultType"))
                rsi.ResultParameters = CStr(rdr("ResultParameter"))
                UserResults.Add(rsi)
            End While
            rdr.Close()

            '/// restore native results, enable/disabled flag -- key infomration is from native code
            '///  in the control we mainly keep the enable/disable flags here in the database
            cmd.CommandText = "SELECT * FROM FMRResultsDefinition WHERE TestID= ?" + _
                           " AND Setup=?" + _
                           " AND UserResultFlag=False" + _
                           " ORDER BY SortIDX"
            rdr = cmd.ExecuteReader()

            ' Only disabled native results have rows, so every one starts enabled.
            For Each nri In Me.NativeResults
                nri.Enable = True
            Next
            While rdr.Read
                Dim StoredName As String = CStr(rdr("ResultName"))

                ' Stored rows only switch the flag on native results that are already registered.
                ' Names that are not registered are ignored, so native results must be registered
                ' before restoring.
                nri = Me.NativeResults.Find(Function(o As NatResultItem) o.Name = StoredName)
                If nri IsNot Nothing Then
                    nri.Enable = CBool(rdr("Enable"))
                End If
            End While
              
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "RestoreParameters")
        Finally

            If Me.DBPtr.State <> ConnectionState.Closed Then Me.DBPtr.Close()
        End Try

    End Sub

    '/// Store setup parameters to DataBase 
    Public Sub StoreParameters()
        Dim i As Integer
        Dim cmd As OleDbCommand

        Dim rsi As UsrResultItem
        Dim nri As NatResultItem

        '/// Do some minimal parameter checking!
        If DBPtr Is Nothing OrElse OwnerSetupNumber = 0 Then
            MyMesgBox("setup number is not set yet", MsgBoxStyle.Critical, "FMRApp")
            Exit Sub
        End If


        Try
            '/// Prepare input data
            DBPtr.Open()

            ' Every row for this test and setup is deleted first, so the inserts below fully
            ' replace what was stored.
            cmd = New OleDbCommand("DELETE * FROM FMRResultsDefinition WHERE TestID=? AND Setup=?", DBPtr)
            cmd.Parameters.AddWithValue("@TestID", If(Me.OwnerTestID, ""))
            cmd.Parameters.AddWithValue("@Setup", CInt(Me.OwnerSetupNumber))
            cmd.ExecuteNonQuery()

            '/// store native results disable flags
            For i = 0 To Me.NativeResults.Count - 1
                nri = Me.NativeResults(i)
                '///  we will not explicity write out any of the default generation into the table
                '///  only those that are defaulted off
                If nri.Enable = False Then
                    cmd.CommandText = "INSERT INTO FMRResultsDefinition (TestID,Setup,UserResultFlag,SortIDX,ResultName,Enable,ResultType,ResultParameter) VALUES (" + _
                                       "?, ?, " + _
                                       "False, ?, ?,False," + _
                                       "?,'')"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@TestID", If(Me.OwnerTestID, ""))
                    cmd.Parameters.AddWithValue("@Setup", CInt(Me.OwnerSetupNumber))
                    ' The list position is saved as SortIDX, and the restore reads rows ORDER BY
                    ' SortIDX, so user results come back in the same order.
                    cmd.Parameters.AddWithValue("@SortIDX", i)
                    cmd.Parameters.AddWithValue("@ResultName", If(nri.Name, ""))
                    cmd.Parameters.AddWithValue("@ResultType", If(nri.Name, ""))
                    cmd.ExecuteNonQuery()
                End If
            Next

            '/// store User created results
            For i = 0 To Me.UserResults.Count - 1
                rsi = Me.UserResults(i)
                cmd.CommandText = "INSERT INTO FMRResultsDefinition (TestID,Setup,UserResultFlag,SortIDX,ResultName,Enable,ResultType,ResultParameter) VALUES (" + _
                                   "?, ?, " + _
                                   "True, ?, ?, ?, " + _
                                   "?,?)"
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@TestID", If(Me.OwnerTestID, ""))
                cmd.Parameters.AddWithValue("@Setup", CInt(Me.OwnerSetupNumber))
                cmd.Parameters.AddWithValue("@SortIDX", i)
                cmd.Parameters.AddWithValue("@ResultName", If(rsi.Prefix, ""))
                cmd.Parameters.AddWithValue("@Enable", rsi.Enable)
                cmd.Parameters.AddWithValue("@ResultType", If(rsi.ResultType, ""))
                cmd.Parameters.AddWithValue("@ResultParameter", If(rsi.ResultParameters, ""))
                cmd.ExecuteNonQuery()
            Next
            
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "StoreParameters")
        Finally
            '/// close Database
            If Me.DBPtr.State <> ConnectionState.Closed Then Me.DBPtr.Close()
        End Try
    End Sub

    Public Function ValidateResultParameter(ByRef rsltType As String, ByRef ParamValue As String) As Boolean
        Dim rtn As Boolean = True
        RaiseEvent ValidateParameter(rsltType, ParamValue, rtn)
        Return rtn
    End Function

    Public Function ValidateAllResultParameters() As Boolean
        Dim allValid As Boolean = True
        Dim UsrRes As UsrResultItem
        Dim ParamValue As String

        For Each UsrRes In Me.UserResults
            ParamValue = UsrRes.ResultParameters
            ' And is used rather than AndAlso, so every parameter is still validated and written
            ' back after an earlier one fails.
            allValid = allValid And ValidateResultParameter(UsrRes.ResultType, ParamValue)
            UsrRes.ResultParameters = ParamValue
        Next

        Return allValid
    End Function

    Public Sub SetDBase(ByVal NewDBase As String)
        Dim OleDbConnStrBldr As OleDbConnectionStringBuilder
        Try
            OleDbConnStrBldr = New OleDbConnectionStringBuilder
            ' An empty path sets the connection to Nothing. Restore and Delete then do nothing,
            ' and Store shows a message instead.
            If NewDBase = "" Then
                DBPtr = Nothing
            Else
                DBPtr = New OleDbConnection
                OleDbConnStrBldr.Provider = "Microsoft.ACE.OLEDB.12.0"
                OleDbConnStrBldr.DataSource = NewDBase
                DBPtr.ConnectionString = OleDbConnStrBldr.ConnectionString
            End If
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "SetDbase")
        End Try

    End Sub

    Public Sub DeleteTestFromDB()
        Dim cmd As OleDbCommand
        If DBPtr Is Nothing Then Exit Sub
        Try
            DBPtr.Open()
            cmd = New System.Data.OleDb.OleDbCommand("", DBPtr)
            ' Setup number 0 deletes the rows of every setup under this test ID.
            If OwnerSetupNumber <> 0 Then
                cmd.CommandText = "DELETE * FROM FMRResultsDefinition where TestID=? AND Setup=?"
                cmd.Parameters.AddWithValue("@TestID", If(OwnerTestID, ""))
                cmd.Parameters.AddWithValue("@Setup", CInt(OwnerSetupNumber))
            Else
                cmd.CommandText = "DELETE * FROM FMRResultsDefinition where TestID=?"
                cmd.Parameters.AddWithValue("@TestID", If(OwnerTestID, ""))
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ExceptionHandler(ex, ErrModID, "DeleteTestFromDB")
        Finally
            If Me.DBPtr.State <> ConnectionState.Closed Then Me.DBPtr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every native result is enabled and no user result is enabled.
    ''' </summary>
    Public Function DefaultSelected() As Boolean
        Dim nri As NatResultItem
        Dim usi As UsrResultItem

        For Each nri In Me.NativeResults
            If nri.Enable = False Then Return False
        Next
        For Each usi In Me.UserResults
            If usi.Enable = True Then Return False
        Next
        Return True
    End Function

    '/// Tests if native results are currently enabled
    Public Function NativeResultsEnabled(ByVal ParamArray ResultList() As String) As Boolean
        Dim i As String
        For Each i In ResultList
            ' A name missing from NRDict throws here. The function returns True as soon as any
            ' listed result is enabled, and False for an empty list.
            If Me.NRDict(i).Enable = True Then Return True
        Next
        Return False
    End Function

    '/// Storeage for native results that come automatically back from the spectrometer
    Public Class NatResultItem
        Public Property Name As String = ""       '/// name actually uploaded into results when this item is found
        Public Property Enable As Boolean = True   '/// This parameter always available
        Public Property Descr As String = ""    '/// Help information
        Public Property Opt As Boolean = False    '/// Item is optional in the result stream that comes back from spectro
        '///   this flag controls if we report to results if not enaabled or nolt found in incoming set 
    End Class

    '/// Storage for user added results
    Public Class UsrResultItem
        Public Property Prefix As String = ""       '/// preloaded label, user can override when editing
        Public Property Enable As Boolean = True   '/// This parameter always available
        Public Property ResultType As String = ""   '/// points back to ResultTypes
        Public Property ResultParameters As String = "" '/// potential user input, passed to results processing
    End Class

    '/// Storeage for available result types
    Public Class RsltType
        Public Property TypeName As String = ""
        Public Property Descr As String = ""    '/// Help information for when we pop this type up for edit
        Public RsList As New List(Of String)   '/// optional set of native result names that compose the result

    End Class

End Class
