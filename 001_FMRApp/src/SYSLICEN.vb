Option Compare Binary
Option Explicit On
Imports System.IO
Module SYSLICEN

    Private Const RevID = "System Revision: "
    Private Const ErrModID = "SYSLICEN: "


    ''' <summary>
    ''' Filled by GetListOfValidSN and read by VerifySN, so GetListOfValidSN must run first; each
    ''' entry is either a date or a registered serial number.
    ''' </summary>
    Private xarrValidSN As New List(Of String)
    ''' <summary>
    ''' One shared form instance that every failed or evaluation check reconfigures and shows.
    ''' </summary>
    Public frLicense As New LicenseForm

    ''' <summary>
    ''' Returns True when any stored entry is a date still ahead of now or exactly equals
    ''' SerialNumber, so one future date accepts every serial number; an empty list gives False.
    ''' </summary>
    Public Function VerifySN(ByVal SerialNumber As String, Optional ByRef Quiet As Boolean = False) As Boolean
        Dim strValidSN As String
        Dim XSNExpired As Boolean
        strValidSN = ""
        XSNExpired = False
        For i As Integer = 0 To xarrValidSN.Count - 1

            ' Entries up to the match are gathered so the error text can list them.
            strValidSN &= " " & xarrValidSN(i)
            If IsDate(xarrValidSN(i)) Then
                ' Only a date that DateDiff places more than zero days after the current time
                ' counts; otherwise the scan moves to the next entry.
                If DateAndTime.DateDiff(DateInterval.Day, DateAndTime.Now, CDate(xarrValidSN(i))) > 0 Then
                    XSNExpired = True
                    Exit For
                Else
                    ''Serial number expired
                End If
            Else
                '' Serial not a date so is registered serial number, not date
                If SerialNumber = xarrValidSN(i) Then
                    XSNExpired = True
                    Exit For
                End If
            End If
        Next
        ' Quiet suppresses only the error form; the return value is unchanged.
        If Not XSNExpired And Not Quiet Then
            frLicense.LicErrPnl.ForeColor = Drawing.ColorTranslator.FromOle(vbRed)
            frLicense.LicErrPnl.Text = "Invalid License Number for QST2010 SN: '" & SerialNumber & "'." & Chr(13) & "Please call Northwind Metrology at 555 010-0199 to receive correct license number. " & Chr(13) & strValidSN
            frLicense.Text = My.Application.Info.AssemblyName & " License Error."
            GShowForm(frLicense)
            frLicense.TopMost = True
        End If
        VerifySN = XSNExpired
    End Function
    ''' <summary>
    ''' Reads AppDataPath\appname.LIC line by line; each line has an 11-character check code in
    ''' columns 1 to 11 and a payload from column 13. A line counts only when its code equals
    ''' MakeSerialNumber of payload &amp; appname &amp; Key, so the file fails under another appname
    ''' or Key.
    ''' </summary>
    Public Function GetListOfValidSN(ByRef appname As String, ByRef Key As String) As Boolean

        Dim strValidSN, strValidSNRDate, strValidSNNum, strValidSNReg As String
        Dim SNExpired As Boolean
        Dim strAReg, strSNRegDate As String
        Dim xtoday As Long
        Dim strvb As String
        Dim strPath, sLine As String
        Dim sFileName As String
        ' Cleared first so entries from an earlier call never reach VerifySN.
        xarrValidSN.Clear()
        strvb = Space(255)
        strPath = AppDataPath & "\" & appname & ".LIC"
        SNExpired = False
        ' With no file, the expired evaluation notice is shown and False is returned without
        ' reading anything.
        If Not File.Exists(strPath) Then
            GShowForm(frLicense)
            frLicense.LicErrPnl.ForeColor = Drawing.ColorTranslator.FromOle(vbRed)
            frLicense.LicErrPnl.Text = "This is an evaluation copy.  It is expired.  To receive a registered copy, please contact Northwind Metrology at 555 010-0199."
            frLicense.Text = appname & " Evaluation Notice"

            Return False
        End If

        Dim streamreader As StreamReader = New StreamReader(strPath)

        Using streamreader
            Do While Not streamreader.EndOfStream
                sLine = streamreader.ReadLine
                ' Mid is 1-based, so column 12 is skipped as a separator.
                strValidSNRDate = Trim(Mid(sLine, 13))
                If Not IsDate(strValidSNRDate) Then
                    strValidSNReg = strValidSNRDate & appname & Key
                    strValidSN = MakeSerialNumber(strValidSNReg, Len(strValidSNReg))
                    ' StrComp here is case-sensitive under Option Compare Binary; lines that do
                    ' not match are skipped.
                    If StrComp(Left(sLine, 11), strValidSN) = 0 Then
                        SNExpired = True
                        xarrValidSN.Add(strValidSNRDate)
                    End If
                Else
                    strValidSNNum = Trim(Mid(sLine, 13))
                    strAReg = strValidSNNum & appname & Key
                    strValidSN = MakeSerialNumber(strAReg, Len(strAReg))
                    ' A matching date line ends the scan at once, so later lines are never read.
                    If (StrComp(Left(sLine, 11), strValidSN) = 0) And IsDate(strValidSNNum) Then
                        ' Example: a payload dated ten days ahead gives 10, shown as the days
                        ' left.
                        xtoday = DateAndTime.DateDiff(DateInterval.Day, DateAndTime.Now, CDate(strValidSNNum))
                        If xtoday > 0 Then
                            SNExpired = True
                            GShowForm(frLicense)
                            frLicense.LicErrPnl.ForeColor = Drawing.ColorTranslator.FromOle(vbBlue)
                            frLicense.LicErrPnl.Text = "This is an evaluation copy.  It will expire in " & xtoday & " days.  To receive a registered copy, please contact Northwind Metrology at 555 010-0199."
                            frLicense.Text = appname & " Evaluation Notice"
                            frLicense.TopMost = True
                            xarrValidSN.Add(strValidSNRDate)
                        Else
                            ''Show Date expired license form
                            GShowForm(frLicense)
                            frLicense.LicErrPnl.ForeColor = Drawing.ColorTranslator.FromOle(vbRed)
                            frLicense.LicErrPnl.Text = "This is an evaluation copy.  It is expired.  To receive a registered copy, please contact Northwind Metrology at 555 010-0199."
                            frLicense.Text = appname & " Evaluation Notice"
                            frLicense.TopMost = True
                            ' The reader is closed before File.Delete so the file is not held
                            ' open; the next call then takes the no-file path. SNExpired is still
                            ' False, so False is returned.
                            streamreader.Close()
                            File.Delete(strPath)
                        End If
                        Return SNExpired
                    End If
                End If

            Loop
            ' Reached only when no date line matched; True if a registered-number line matched.
            If Not SNExpired Then
                GShowForm(frLicense)
                frLicense.LicErrPnl.ForeColor = Drawing.ColorTranslator.FromOle(vbRed)
                frLicense.LicErrPnl.Text = "Invalid License Number for " & appname & "." & Chr(13) & "Please call Northwind Metrology at 555 010-0199 to receive correct license number."
                frLicense.Text = appname & " License Error."
                frLicense.TopMost = True
                Return SNExpired
            Else
                Return True

            End If

        End Using

    End Function

    ''' <summary>
    ''' Feeds the low eight bits of each character's Asc code, least significant bit first, shifting
    ''' right and applying the polynomial when the outgoing bits differ. r is ByRef, so the caller's
    ''' variable ends holding the result too.
    ''' </summary>
    Private Function CalcCRC(ByRef buf As String, ByRef cnt As Integer, ByRef r As UInt32) As UInt32
        '   This routine Calculates a 32-bit CRC over the given buffer

        Dim n, c As Integer
        For n = 1 To cnt
            c = Asc(Mid(buf, n, 1))
            For idx As Integer = 0 To 7
                If (c And 1) Xor (r And 1) Then
                    r = (r >> 1) Xor &HEDB88320UI
                Else
                    r = r >> 1
                End If
                c >>= 1
            Next
        Next


        Return r
    End Function
    Public Function MakeSerialNumber(ByRef sBuf As String, ByVal nLen As Integer) As String
        Dim ns As String
        Dim crs32 As UInt32
        Dim r As UInt32
        ' The register starts with all bits set, and no final inversion follows.
        r = &HFFFFFFFFUI
        crs32 = CalcCRC(sBuf, nLen, r)
        ns = crs32.ToString("D9")
        ' Example: 123456789 becomes "45-6789-123", 11 characters. A ten-digit value loses its
        ' tenth digit.
        MakeSerialNumber = Mid(ns, 4, 2) & "-" & Mid(ns, 6, 4) & "-" & Mid(ns, 1, 3)
    End Function

End Module
