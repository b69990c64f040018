''' <summary>
''' Converts one ECLIPSE VFPPROD production table into IMEX *PTUBE1 text lines and stores them in
''' the current VFPTABLE entry. SetEclRec must receive records in order: record 1 sets table number,
''' depth and the flow, WFR, GFR, THP and ALQ types; records 2 to 6 keep each axis's value text and
''' count; record 7 sizes the five-dimensional BHP array and each record from 7 on fills one row.
''' GetImexOutput then writes header lines with unit-converted axis values and one BHP line per
''' flow, GFR, WFR and ALQ combination. Errors are logged and reported through qOK rather than
''' thrown.
''' </summary>
Public Class VFPPRODInfo
    Private _zTHP As String
    Private _zALQ As String
    Private _zFLO As String
    Private _zWFR As String
    Private _zGFR As String

    Public Property zTableNumber As String
    Public Property zDepth As String
    Public Property zFLO As String
        Get
            Return _zFLO
        End Get
        Set(ByVal value As String)
            ' The stored value gains a leading asterisk, so assigning "WG" yields "*WG";
            ' GetImexOutput relies on this when it reassigns the bare names WTG and TML.
            _zFLO = "*" & value
        End Set
    End Property

    Public Property zWFR As String
        Get
            Return _zWFR
        End Get
        Set(ByVal value As String)
            ' ECLIPSE WCT becomes *WCUT; any other name just gains an asterisk.
            _zWFR = If(value.Equals("WCT"), "*WCUT", "*" & value)
        End Set
    End Property

    Public Property zGFR As String
        Get
            Return _zGFR
        End Get
        Set(ByVal value As String)
            _zGFR = "*" & value
        End Set
    End Property

    Public Property zTHP As String
        Get
            Return _zTHP
        End Get
        Set(ByVal value As String)
            ' Only a missing value ("*") or THP maps to *WHP; anything else stores a marker text
            ' that GetImexOutput writes out as the THP header line.
            _zTHP = If(value.Equals("*") Or value.Equals("THP"), "*WHP", "**FAILED - SHOULD HAVE BEEN THP")
        End Set
    End Property

    Public Property zALQ As String
        Get
            Return _zALQ
        End Get
        Set(ByVal value As String)
            ' Besides choosing the IMEX keyword, gas-lift cases raise shared flags: GRAT or a
            ' blank or defaulted value sets qGLIFTRATE, IGLR sets qGLIFTGLR; nothing here clears
            ' them.
            Select Case value
                Case "GRAT", "", " ", "*"
                    _zALQ = "*LFG"
                    Ecl2ImexGlobals.qGLIFTRATE = True
                Case "IGLR"
                    _zALQ = "*LFR"
                    Ecl2ImexGlobals.qGLIFTGLR = True
                Case "TGLR"
                    _zALQ = "*LFT"
                Case "DENO"
                    _zALQ = "*DNO"
                Case "DENG"
                    _zALQ = "*DNG"
                Case "COMP", "PUMP", "BEAN"
                    _zALQ = "*ALQ"
                Case Else
                    _zALQ = "** UNKNOWN ECLIPSE ALQ"
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Maps ECLIPSE header record number (2 flow, 3 THP, 4 WFR, 5 GFR, 6 ALQ) to the IMEX slot in
    ''' _zImexRec (2 flow, 3 GFR, 4 WFR, 5 ALQ, 6 THP), following IMEXPTubeRecNum.
    ''' </summary>
    Private ReadOnly _mappings As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Raw axis value text, indexed by IMEX slot 2 to 6.
    ''' </summary>
    Private ReadOnly _zImexRec(6) As String
    Private _zImexOut() As String
    ''' <summary>
    ''' Number of values per axis, indexed by ECLIPSE record number 2 to 6; these counts size both
    ''' the BHP array and the output.
    ''' </summary>
    Private ReadOnly _iRecordCounts(6) As Integer
    ''' <summary>
    ''' BHP values indexed as (THP, WFR, GFR, ALQ, flow), each dimension sized from _iRecordCounts.
    ''' </summary>
    Private _sBHPTable(,,,,) As Double

    Public Sub New()
        On Error GoTo ErrorHandler

        ' The mapping dictionary is filled once here; a second SetMapping call would throw on
        ' duplicate keys and only be logged.
        Call SetMapping(False)

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - New", False)
        Resume ExitHere
    End Sub

    Public Sub SetBasicTokens(ByVal eclBasicTokens() As String, ByRef qOK As Boolean)
        qOK = False

        Dim zInfo As String = ""
        On Error GoTo ErrorHandler

        Me.zTableNumber = eclBasicTokens(0)
        Me.zDepth = eclBasicTokens(1)
        ' zDepth is text, so this comparison converts it to a number; "0" and "0.0" are both
        ' caught, and non-numeric text raises an error that ends the method with qOK False.
        If Me.zDepth = 0.0# Then
            Me.zDepth = "0.001"
            zInfo = "The bottom hole depth for the table " & Me.zTableNumber & " is zero in the VFPPROD keyword, which has been changed to 0.001."
            If Not ECLipse2Imex.qSilent_G Then MsgBox(zInfo)
            Call DataImporterDebug("DEBUG", zInfo, False)
        End If
        Me.zFLO = eclBasicTokens(2)
        Me.zWFR = eclBasicTokens(3)
        Me.zGFR = eclBasicTokens(4)

        ' CheckVFPINDEX may replace the table number, and the result goes into the last VFPTABLE
        ' entry, so that entry must exist before record 1 arrives.
        Me.zTableNumber = CheckVFPINDEX("VFPPROD", Me.zTableNumber)
        VFPTABLE(nVFPTABLE_G - 1).nVFP = CInt(Me.zTableNumber)

        ' THP and ALQ types are optional tokens; when absent, "*" gives *WHP and *LFG, the latter
        ' also setting qGLIFTRATE.
        If eclBasicTokens.Length > 5 Then
            Me.zTHP = eclBasicTokens(5)
        Else
            Me.zTHP = "*"
        End If

        If eclBasicTokens.Length > 6 Then
            Me.zALQ = eclBasicTokens(6)
        Else
            Me.zALQ = "*"
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - SetBasicTokens", False)
        Resume ExitHere
    End Sub

    Private Sub SetMapping(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        _mappings.Add(1, 1)
        _mappings.Add(2, 2)
        _mappings.Add(3, 6)
        _mappings.Add(4, 4)
        _mappings.Add(5, 3)
        _mappings.Add(6, 5)

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - SetMapping", False)
        Resume ExitHere
    End Sub

    Public Sub SetEclRec(ByVal nRecord As Integer, ByVal zEclRecord As String, ByVal zEclTokens() As String, ByVal nEclTokens As Integer, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        ' Records 2 to 6 set the counts that SetupBHPArray reads at record 7, so a BHP row
        ' arriving before them would size the array from zero counts.
        If nRecord = 1 Then 'Basic Information
            Call Me.SetBasicTokens(zEclTokens, qOK)
            If Not qOK Then Exit Sub
        ElseIf nRecord = 7 Then 'First Row of BHP
            Call Me.SetupBHPArray(qOK)
            If Not qOK Then Exit Sub

            Call Me.AddEclBhpRow(zEclTokens, qOK)
            If Not qOK Then Exit Sub
        ElseIf nRecord > 7 Then 'Adds a new BHP Row Data
            Call Me.AddEclBhpRow(zEclTokens, qOK)
            If Not qOK Then Exit Sub
        Else
            ' A trailing "/" terminator is stripped from the stored text; only records 2 to 6
            ' reach here with a mapping entry.
            _zImexRec(_mappings.Item(nRecord)) = zEclRecord.TrimEnd("/"c)
            _iRecordCounts(nRecord) = nEclTokens
        End If

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - SetEclRec", False)
        Resume ExitHere
    End Sub

    Private Sub AddEclBhpRow(ByVal zEclTokens() As String, ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        ' The first four tokens are 1-based axis indices (THP, WFR, GFR, ALQ), made 0-based here;
        ' e.g. "2 1 3 1" lands at (1,0,2,0).
        Dim iThp As Integer = CDbl(zEclTokens(0)) - 1
        Dim iWct As Integer = CDbl(zEclTokens(1)) - 1
        Dim iGor As Integer = CDbl(zEclTokens(2)) - 1
        Dim iAlq As Integer = CDbl(zEclTokens(3)) - 1

        Dim qWarningMessage As String
        Dim qWarned = False

        ' One BHP value per flow rate follows the four indices, so token 4+i holds the value for
        ' flow i.
        For iBhp = 0 To _iRecordCounts(2) - 1
            ' Zero BHP is replaced by 0.01 before storing; qWarned is local, so the warning shows
            ' at most once per row, not once per table.
            If Double.Parse(zEclTokens(4 + iBhp)) = 0.0# Then
                'Zero value found, change to 0.01
                If qWarned = False Then
                    'First warning
                    qWarningMessage = "WARNING: Zero value is found in the BHP data which is adjusted to 0.01."
                    If Not ECLipse2Imex.qSilent_G Then MsgBox(qWarningMessage)
                    Call DataImporterDebug("DEBUG", qWarningMessage, False)
                    qWarned = True
                End If
                zEclTokens(4 + iBhp) = "0.01"
            End If
            _sBHPTable(iThp, iWct, iGor, iAlq, iBhp) = Double.Parse(zEclTokens(4 + iBhp))
        Next

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - AddEclBhpRow", False)
        Resume ExitHere
    End Sub

    Private Sub SetupBHPArray(ByRef qOK As Boolean)
        qOK = False

        On Error GoTo ErrorHandler

        ' Dimensions follow ECLIPSE record order THP, WFR, GFR, ALQ, with flow last, matching the
        ' index order AddEclBhpRow uses.
        ReDim _sBHPTable(_iRecordCounts(3) - 1, _iRecordCounts(4) - 1, _iRecordCounts(5) - 1, _iRecordCounts(6) - 1, _iRecordCounts(2) - 1)

        qOK = True

ExitHere:
        Exit Sub

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - SetupBHPArray", False)
        Resume ExitHere
    End Sub

    Private Function ConvertValArrStr(ByVal zInVals As String, ByVal zQuantity As String, ByRef qOK As Boolean) As String
        qOK = False

        On Error GoTo ErrorHandler

        Dim sOutVal As Double

        ' An empty separator array splits on whitespace and drops empty entries; empty input
        ' yields zero values and returns an empty string.
        Dim zInArr() As String = zInVals.Split(New String() {}, StringSplitOptions.RemoveEmptyEntries)
        Dim nUsed As Integer = UBound(zInArr) + 1
        Dim zInfo As String

        For iIndex As Integer = 0 To nUsed - 1
            zInfo = ""
            ' Each value is converted as zQuantity into the units in zUnits_G; any failure jumps
            ' to the handler, which returns Nothing with qOK False so the caller goes to Failed.
            sOutVal = convertValue(zQuantity, zInfo, zUnits_G, CDbl(zInArr(iIndex)))
            zInArr(iIndex) = sOutVal.ToString
        Next

        qOK = True

        Return String.Join(" ", zInArr)

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - ConvertValArrStr", False)
        Return Nothing
    End Function

    Public Function GetImexOutput(ByRef qOK As Boolean) As String()
        qOK = False

        On Error GoTo ErrorHandler

        ' Thirteen header lines fill indices 0 to 12 and BHP rows start at 13. For example, 10
        ' flows, 3 GFR, 4 WFR and 2 ALQ values give 240 rows and an upper bound of 252.
        ReDim _zImexOut(12 + _iRecordCounts(2) * _iRecordCounts(5) * _iRecordCounts(4) * _iRecordCounts(6))

        Dim iHour As Integer
        Dim sBhp As Double
        Dim zBhpVals As String = ""
        Dim zInfo, zTemp, zHold As String
        Dim iThp, iWct, iGor, iAlq As Integer
        Dim qOK2 As Boolean
        Dim iImexOut As Integer

        _zImexOut(0) = "*PTUBE1 " & Me.zTableNumber
        _zImexOut(1) = "*DEPTH " & Me.zDepth

        iImexOut = 2
        ' iHour holds the IMEX slot in _zImexRec being read: 2 flow, 3 GFR, 4 WFR, 5 ALQ, 6 THP.
        iHour = 2

        ' Reassigning through the property adds the asterisk back, so *WG and *WGV become *WTG and
        ' *TM becomes *TML, which the Select below matches.
        If Me.zFLO = "*WG" Or Me.zFLO = "*WGV" Then
            Me.zFLO = "WTG"
        ElseIf Me.zFLO = "*TM" Then
            Me.zFLO = "TML"
        End If

        _zImexOut(iImexOut) = Me.zFLO

        'Flow Rates
        Select Case Me.zFLO
            Case "*OIL"
                zTemp = "ORAT"
            Case "*LIQ"
                zTemp = "LRAT"
            Case "*GAS"
                zTemp = "GRAT"
            Case "*WTG"
                zTemp = "GRAT"
            Case "*TML"
                zTemp = "TML"
        End Select
        ' Flow values are converted with the rate quantity for their type; *WTG converts like gas
        ' rate.
        zHold = ConvertValArrStr(_zImexRec(iHour), zTemp, qOK2)
        If qOK2 = False Then GoTo Failed
        _zImexOut(iImexOut + 1) = zHold
        iImexOut = iImexOut + 2

        'GOR Values
        iHour = 3

        ' Assigning AMW through the property stores *AMW before the header is written;
        ' Substring(1) drops the asterisk to name the conversion quantity.
        If Me.zGFR = "*MMW" Then zGFR = "AMW"    'Temp fix
        _zImexOut(iImexOut) = Me.zGFR
        zHold = ConvertValArrStr(_zImexRec(iHour), Me.zGFR.Substring(1), qOK2)
        If qOK2 = False Then GoTo Failed
        _zImexOut(iImexOut + 1) = zHold
        iImexOut = iImexOut + 2

        'Water Cut Values
        iHour = 4
        _zImexOut(iImexOut) = Me.zWFR
        ' The header line is already written here, so *WTF stays in the output while the values
        ' convert as WMF.
        If Me.zWFR = "*WTF" Then zWFR = "WMF"    'Temp fix
        zHold = ConvertValArrStr(_zImexRec(iHour), Me.zWFR.Substring(1), qOK2)
        If qOK2 = False Then GoTo Failed
        _zImexOut(iImexOut + 1) = zHold
        iImexOut = iImexOut + 2

        'Artificial Lift Quanitity
        iHour = 5
        _zImexOut(iImexOut) = Me.zALQ
        ' Only gas-lift rate and ratio types get a conversion quantity; other ALQ types pass an
        ' empty quantity to convertValue.
        Select Case Me.zALQ
            Case "*LFG"
                zTemp = "GRAT"
            Case "*LFR", "*LFT"
                zTemp = "GLR"
            Case Else
                zTemp = ""
        End Select
        zHold = ConvertValArrStr(_zImexRec(iHour), zTemp, qOK2)
        If qOK2 = False Then GoTo Failed
        _zImexOut(iImexOut + 1) = zHold
        iImexOut = iImexOut + 2

        'THP Values
        iHour = 6
        _zImexOut(iImexOut) = Me.zTHP
        zHold = ConvertValArrStr(_zImexRec(iHour), "PRES", qOK2)
        If qOK2 = False Then GoTo Failed
        _zImexOut(iImexOut + 1) = zHold
        iImexOut = iImexOut + 2

        'Start of BHP Values
        _zImexOut(iImexOut) = "*BHP"
        iImexOut = iImexOut + 1

        ' The outer loop runs over flow index (count of record 2) and the inner one over THP index
        ' (count of record 3), so each line holds one BHP per THP value; e.g. 5 THP values give
        ' four indices plus five BHPs.
        For iThp = 0 To _iRecordCounts(2) - 1
            For iWct = 0 To _iRecordCounts(4) - 1
                For iGor = 0 To _iRecordCounts(5) - 1
                    For iAlq = 0 To _iRecordCounts(6) - 1
                        zBhpVals = ""

                        For iBhp = 0 To _iRecordCounts(3) - 1
                            zInfo = ""
                            sBhp = convertValue("PRES", zInfo, zUnits_G, _sBHPTable(iBhp, iWct, iGor, iAlq, iThp))
                            ' A BHP that converts to zero is written as 0.01, matching the input
                            ' adjustment in AddEclBhpRow.
                            If sBhp = 0.0# Then
                                sBhp = 0.01
                            End If

                            zBhpVals &= " " & sBhp.ToString
                        Next

                        ' Index order on the line is flow, GFR, WFR, ALQ, all 1-based.
                        _zImexOut(iImexOut) = (iThp + 1).ToString & " " & (iGor + 1).ToString & " " & (iWct + 1).ToString & " " & (iAlq + 1).ToString & zBhpVals
                        iImexOut = iImexOut + 1
                    Next
                Next
            Next
        Next

        'Ensuring more memory is set aside for temportart Imex Arrays
        VFPTABLE(nVFPTABLE_G - 1).VFPLength = iImexOut
        ReDim VFPTABLE(nVFPTABLE_G - 1).sVFP(iImexOut - 1)

        For iLoop = 0 To iImexOut - 1
            VFPTABLE(nVFPTABLE_G - 1).sVFP(iLoop) = _zImexOut(iLoop)
        Next

        qOK = True

        Return _zImexOut

ErrorHandler:
        Call DataImporterDebug("DEBUG", ErrorToString() & " in VFPPRODInfo - GetImexOutput", False)
        ' Logged errors and failed conversions both end at Failed, returning Nothing with qOK
        ' False.
        Resume Failed

Failed:
        Return Nothing
    End Function
End Class

''' <summary>
''' Record layout of an ECLIPSE VFPINJ table: basic data, flow and THP headers, then BHP rows from
''' record 4; MaxHeaders is the last header record.
''' </summary>
Friend Enum EclVFPINJRecNum As Integer
    BasicData = 1
    FLO = 2
    THP = 3
    MaxHeaders = 3
    BHPStart = 4
End Enum

''' <summary>
''' Numbers match those SetEclRec tests: record 1 basic data, 2 to 6 axis headers, BHP rows from 7.
''' </summary>
Friend Enum EclVFPProdRecNum As Integer
    BasicData = 1
    FLO = 2
    THP = 3
    WFR = 4
    GFR = 5
    ALQ = 6
    MaxHeaders = 6
    BHPStart = 7
End Enum

''' <summary>
''' Slot numbers of the IMEX *PTUBE1 sections, used as the target values in _mappings and as iHour
''' in GetImexOutput.
''' </summary>
Friend Enum IMEXPTubeRecNum As Integer
    BasicData = 1
    FLO = 2
    GFR = 3
    WFR = 4
    ADD = 5
    WHP = 6
End Enum
