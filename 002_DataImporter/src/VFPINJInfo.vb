' Collects the records of one Eclipse VFPINJ injection table and rewrites them as IMEX table text
' lines, with unit conversion. The caller feeds records in order through SetEclRec. Record 1 sets
' the table number, depth, flow kind and pressure kind. Records 2 and 3 store the flow-rate and
' pressure value lists and their token counts. Record 4 sizes the BHP grid from those counts, and
' record 4 and every later record each fill one grid row. GetImexOutput then builds the output
' lines and also copies them into the last entry of the shared VFPTABLE, while errors are logged
' and reported through ByRef flags rather than raised.
Option Strict On
Option Explicit On
Imports MemoryCopy
Public Class VFPINJInfo
    Public Property zTableNumber As String
    Public Property zDepth As String
    Private _zFLO As String
    Private _zTHP As String
    ''' <summary>
    ''' Maps record numbers 2 and 3 to their slots in _zImexRec; any other number reaching the
    ''' lookup raises KeyNotFound, which the handler turns into qOK = False.
    ''' </summary>
    Private ReadOnly _mappings As New Dictionary(Of Int32, Int32)
    Private ReadOnly _zImexRec(3) As String
    Private _zImexOut() As String
    ''' <summary>
    ''' Token counts of records 2 (flow values) and 3 (pressure values); these give the BHP grid
    ''' size and the number of output lines.
    ''' </summary>
    Private ReadOnly _iRecordCounts(3) As Integer
    ''' <summary>
    ''' Indexed (pressure index, flow index); record 4 must come after records 2 and 3, or ReDim
    ''' gets wrong bounds.
    ''' </summary>
    Private _sBHPTable(,) As Double
        Public Property zFLO As String
            Get
                Return _zFLO
            End Get
            Set(value As String)
                ' The stored value always carries a leading "*", so "WG" is read back as "*WG".
                _zFLO = "*" & value
            End Set
        End Property
        Public Property zTHP As String
            Get
                Return _zTHP
            End Get
            Set(value As String)
                ' A missing token or "THP" gives "*WHP"; any other text stores a marker string
                ' that appears verbatim in the output.
                _zTHP = If(value.Equals("*") Or value.Equals("THP"), "*WHP", "**FAILED - SHOULD HAVE BEEN THP")
            End Set
        End Property
        Public Sub New()
            Dim qOK As Boolean
            On Error GoTo CatchAll
            SetMapping(qOK)
            If Not qOK Then Return
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - New", False)
            Resume SafeExit
        End Sub
        Public Sub SetBasicTokens(eclBasicTokens() As String, ByRef qOK As Boolean)
            qOK = False
            On Error GoTo CatchAll
            zTableNumber = eclBasicTokens(0)
            zDepth = eclBasicTokens(1)
            zFLO = eclBasicTokens(2)
            zTableNumber = Eclipse2ImexSCHEDULE.CheckVFPINDEX("VFPINJ", zTableNumber)
            ' Writes into the most recently added VFPTABLE entry, so the caller must have added it
            ' first (nVFPTABLE_G >= 1).
            VFPTABLE(nVFPTABLE_G - 1).nVFP = CInt(zTableNumber)
        If (eclBasicTokens.Length > 3) Then
            zTHP = CStr(eclBasicTokens(3))
        Else
            zTHP = "*"
        End If
        qOK = True
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - SetBasicTokens", False)
            Resume SafeExit
        End Sub
        Private Sub SetMapping(ByRef qOK As Boolean)
            qOK = False
            On Error GoTo CatchAll
            _mappings.Add(1, 1)
            _mappings.Add(2, 2)
            _mappings.Add(3, 3)
            qOK = True
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - SetMapping", False)
            Resume SafeExit
        End Sub
        Public Sub SetEclRec(nRecord As Integer, zEclRecord As String, zEclTokens() As String, nEclTokens As Integer, ByRef qOK As Boolean)
            Dim qOK2 As Boolean
            qOK = False
            On Error GoTo CatchAll
            ' Records 2 and 3 fall to the Else branch; on a failed helper, Return leaves qOK
            ' False.
            If (nRecord = 1) Then
                SetBasicTokens(zEclTokens, qOK2)
                If Not qOK2 Then Return
            ElseIf (nRecord = 4) Then
                SetupBHPArray(qOK2)
                If Not qOK2 Then Return
                AddEclBhpRow(zEclTokens, qOK2)
                If Not qOK2 Then Return
            ElseIf (nRecord > 4) Then
                AddEclBhpRow(zEclTokens, qOK2)
                If Not qOK2 Then Return
            Else
                ' Trailing "/" terminators are removed before the list is stored for
                ' ConvertValArrStr.
                _zImexRec(_mappings.Item(nRecord)) = zEclRecord.TrimEnd("/"c)
                _iRecordCounts(nRecord) = nEclTokens
            End If
            qOK = True
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - SetEclRec", False)
            Resume SafeExit
        End Sub
        Private Sub AddEclBhpRow(zEclTokens() As String, ByRef qOK As Boolean)
            Dim qOK2, qWarnUser As Boolean
            qOK = False
            On Error GoTo CatchAll
            ' The first token is a 1-based pressure index, so "2" fills row 1; the remaining
            ' tokens are one BHP per flow value.
            Dim i As Integer = CInt(CDbl(zEclTokens(0)) - 1)
            qWarnUser = False
            For j = 0 To _iRecordCounts(2) - 1
                ' Zeros become 0.01, and the warning is shown or logged once per row, not per
                ' value.
                If Double.Parse(zEclTokens(1 + j)) = 0 Then
                    If Not qWarnUser Then
                        Dim zMsg As String  = "WARNING: Zero value is found in the BHP data which is adjusted to 0.01." 
                        If Not qSilent_G Then
                            MsgBox(zMsg)
                        End If
                        DataImporterDebug("DEBUG", zMsg, qOK2) 
                        qWarnUser = True
                    End If
                    zEclTokens(1 + j) = "0.01"
                End If
                _sBHPTable(i, j) = Double.Parse(zEclTokens(1 + j))
            Next
            qOK = True
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - AddEclBhpRow", False)
            Resume SafeExit
        End Sub
        Private Sub SetupBHPArray(ByRef qOK As Boolean)
            qOK = False
            On Error GoTo CatchAll
            ReDim _sBHPTable(_iRecordCounts(3) - 1, _iRecordCounts(2) - 1)
            qOK = True
SafeExit:
            Return
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - SetupBHPArray", False)
            Resume SafeExit
        End Sub

        Private Function ConvertValArrStr(zInVals As String, zQuantity As String, ByRef qOK As Boolean) As String
            Dim nValue As Double
            qOK = False
            On Error GoTo CatchAll
            ' An empty separator array splits on whitespace, and RemoveEmptyEntries drops the gaps
            ' left by repeated spaces.
            Dim tuVals As String() = zInVals.Split(New String() {}, StringSplitOptions.RemoveEmptyEntries)
            Dim nV As Integer = UBound(tuVals) + 1
            For j = 0 To nV - 1
                Dim zFrom As String = ""
                nValue = convertValue(zQuantity,
                                                 zFrom,
                                                 Ecl2ImexGlobals.zUnits_G,
                                                 CDbl(tuVals(j)))
                tuVals(j) = nValue.ToString
            Next
            qOK = True
            ' For example, "100  200" becomes two converted values joined by a single space; on
            ' error the handler returns Nothing with qOK False.
            Return String.Join(" ",tuVals)
CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - ConvertValArrStr", False)
            Return Nothing
        End Function
        Public Function GetImexOutput(ByRef qOK As Boolean) As String()
            Dim zTmp, zQuant As String
            Dim VL As Double
            Dim Contr As String = ""
            Dim qOK3 As Boolean

            qOK = False
            On Error GoTo CatchAll
            ' Seven fixed lines (table, depth, flow keyword, flow values, pressure keyword,
            ' pressure values, "*BHP") plus one line per flow value, so the upper bound 6 + count
            ' fits exactly.
            ReDim _zImexOut(6 + _iRecordCounts(2))
            _zImexOut(0) = "*ITUBE1 " & zTableNumber
            _zImexOut(1) = "*DEPTH " & zDepth
            Dim i As Integer = 2

            Dim k As Integer = 2

        ' Rewriting goes through the setter, so "GAS" is stored as "*GAS" and "TML" as "*TML",
        ' which matches the Select cases below.
        If zFLO = "*WG" Or zFLO = "*WGV" Then
            zFLO = "GAS"
        ElseIf zFLO = "*TM" Then
            zFLO = "TML"
        End If
        _zImexOut(i) = zFLO
            Select Case zFLO
                Case "*OIL"
                    zQuant = "ORAT"
                Case "*WAT"
                    zQuant = "WRAT"
                Case "*GAS"
                    zQuant = "GRAT"
                Case "*TML"
                    zQuant = "TML"
            End Select

            zTmp = ConvertValArrStr(_zImexRec(k), zQuant, qOK3)
            If Not qOK3 Then GoTo EH

            _zImexOut(i + 1) = zTmp
            i += 2

            k = 3
            _zImexOut(i) = zTHP

            zTmp = ConvertValArrStr(_zImexRec(k), "PRES", qOK3)
            If Not qOK3 Then GoTo EH

            _zImexOut(i + 1) = zTmp
            i += 2
            _zImexOut(i) = "*BHP"
            i += 1

            ' The grid is written transposed: one line per flow value, listing its BHP across all
            ' pressures. With 2 flows and 3 pressures that gives lines "1  b00 b10 b20" and "2
            ' b01 b11 b21".
            For j = 0 To _iRecordCounts(2) - 1
                Contr = ""

                For jj = 0 To _iRecordCounts(3) - 1
                    VL = convertValue("PRES",
                                               "",
                                               Ecl2ImexGlobals.zUnits_G,
                                               _sBHPTable(jj, j))
                    Contr = Contr & " " & VL.ToString
                Next

                _zImexOut(i) = (j + 1).ToString & " " & Contr
                i += 1
            Next

            ' Here i equals the number of lines written, so VFPLength and sVFP cover exactly the
            ' filled part of _zImexOut.
            VFPTABLE(nVFPTABLE_G - 1).VFPLength = i
            ReDim VFPTABLE(nVFPTABLE_G - 1).sVFP(i - 1)
            For j = 0 To i - 1
                VFPTABLE(nVFPTABLE_G - 1).sVFP(j) = _zImexOut(j)
            Next

            qOK = True
            Return _zImexOut

CatchAll:
            DataImporterDebug("DEBUG", ErrorToString() & " in VFPINJInfo - GetImexOutput", False)
            ' Errors jump to EH, which returns Nothing while qOK stays False.
            Resume EH
EH:
            Return Nothing
        End Function
    End Class
