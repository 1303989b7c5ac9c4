Imports System.Runtime.InteropServices

''' <summary>
''' The module's start class, which the host creates by its ProgID. Initialize takes the host object
''' and the setup database, sets up the settings, the analyzer, the magnet and the licence state;
''' CreateTest then makes a test by its TestID with its icon, CreateForm its form, and ShowSettings
''' opens the FMR settings.
''' </summary>
<ComVisible(True)> _
<ProgId("FMRApp.Application")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class Application

    Private Const LicenseKey As String = "FMR2010"
    ''' <summary>Host function names of the hardware options this module uses.</summary>
    Public Const InternalAnalyzerOption As String = "FMR"
    Public Const ExternalAnalyzerOption As String = "FMR2"
    Public Const MagnetOption As String = "FSB"

    Public Sub Initialize(ByRef qs As Object, ByVal SetupDBase As String)
        qst = qs
        GetAppDataPath()
        InitVividColors()

        ' The internal set first: it sets Unit and UnitMHz, which the tests' result names read.
        IntFMRSettings.SetDBase(SetupDBase, "")
        ExtFMRSettings.SetDBase(SetupDBase, "Ext")
        IntFMRSettings.RestoreSettings()
        ExtFMRSettings.RestoreSettings()
        gFMRSettings = If(IntFMRSettings.SpectrumAnalyzer = 0, IntFMRSettings, ExtFMRSettings)

        SA = New clsSA2010
        SA.Initialize(qst.HOptionManager.GetPointerByFunction(InternalAnalyzerOption))
        ' The analyzer that the stored settings name is put in force, at its set's default AC gain.
        SA.SetAnalyzer(gFMRSettings.SpectrumAnalyzer)
        If SA.Present Then SA.FMRHDW.ACGaindB = gFMRSettings.DefACGain
        SAPresent = SA.Present
        ExternalSpectrumCapable = qst.HOptionManager.GetPointerByFunction(ExternalAnalyzerOption) IsNot Nothing
        FldCntrl = New clsFieldControl
        FldCntrl.Initialize(qst.HOptionManager.GetPointerByFunction(MagnetOption))
        FSBPresent = FldCntrl.Present
        myLMSolver = New FitUtilityNET.Application

        LicenseProblemAbort = Not (GetListOfValidSN(AssyName, LicenseKey) AndAlso VerifySN(SA.QSTSN))
    End Sub

    ''' <summary>The test TestID, which the host knows as TestName, and its icon; Nothing for an unknown TestID.</summary>
    Public Function CreateTest(ByVal TestID As String, ByVal TestName As String, ByRef TestIcon As Icon) As Quasi97.clsQSTTestNET
        Dim test As Quasi97.clsQSTTestNET
        Select Case TestID
            Case "FMRS" : test = New FMRSTest : TestIcon = My.Resources.fmrs
            Case "CDM" : test = New clsCDMTest : TestIcon = My.Resources.fmrcdm
            Case "FMRSweep" : test = New clsFMRSweep : TestIcon = My.Resources.fmrangle
            Case "FMR Transfer" : test = New clsFMRTransfer : TestIcon = My.Resources.fmrtransfer
            Case "RPL Stability" : test = New clsRPLStab : TestIcon = My.Resources.fmrstab
            Case "RPLT" : test = New clsRPLT : TestIcon = My.Resources.rplt
            Case "RPLT2" : test = New clsRPLT2 : TestIcon = My.Resources.rplt2
            Case "SFT" : test = New clsSFTTest : TestIcon = My.Resources.sftTest
            Case Else : Return Nothing
        End Select
        TestListCol.Add(TestName)
        Return test
    End Function

    ''' <summary>A new form of a test that CreateTest made, attached to it.</summary>
    Public Function CreateForm(ByVal Test As Quasi97.clsQSTTestNET) As Quasi97.ucGenericTestForm
        Dim form As Quasi97.ucGenericTestForm
        Select Case Test.TestID
            Case "FMRS" : form = New ucFMRS
            Case "CDM" : form = New ucCDM
            Case "FMRSweep" : form = New ucFMRSweep
            Case "FMR Transfer" : form = New ucFMRTC
            Case "RPL Stability" : form = New ucRPLStab
            Case "RPLT" : form = New ucRPLT
            Case "RPLT2" : form = New ucRPLT2
            Case Else : form = New ucSFT
        End Select
        form.RunTimeInit(Test)
        Return form
    End Function

    Public Sub ShowSettings()
        SA.ShowTestSettings()
    End Sub

End Class
