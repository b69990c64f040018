Partial Module ECLipse2Imex

    ''' <summary>
    ''' Translates one CARFIN or RADFIN block into IMEX *REFINE statements over two passes. Pass
    ''' 1 checks the block and notes which NXFIN..HZFIN keywords appear. Pass 2 writes the
    ''' output. Variable-size refinements are written after both passes end.
    ''' </summary>
    Public Sub TransLateEclipseKeysLGR(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qTrans As Boolean, ByRef qOK As Boolean)

        Dim nLines_L As Integer
        Dim iC1, iC2, iC3 As Integer
        Dim iC4, iC5 As Integer
        Dim ppK As Integer
        Dim iKey, iKeyRec, iLevel, iField As Integer
        Dim nSlash As Integer
        Dim iI1, iI2, iJ1, iJ2, iK1, iK2 As Integer
        Dim iNX, iNY, iNZ As Integer
        Dim iNXFIN() As Integer
        Dim iNYFIN() As Integer
        Dim iNZFIN() As Integer
        Dim iHX() As Integer
        Dim iHY() As Integer
        Dim iHZ() As Integer
        Dim zNXFIN() As String
        Dim zNYFIN() As String
        Dim zNZFIN() As String
        Dim qNxFin, qNyFin, qNzFin As Boolean
        Dim qHxFin, qHyFin, qHzFin As Boolean
        Dim qOK_L As Boolean
        Dim zLGRName As String
        Dim zParent As String
        Dim l, l2 As Integer
        Dim i1, j1, k1 As Integer
        Dim i, j, k As Integer
        Dim iArg As Integer
        Dim nelems1 As Integer
        Dim nPresI, nPresJ, nPresK As Integer
        Dim nPresIJ, nPresIJK As Integer
        Dim qVar As Boolean
        Dim zLgrDefStruct As Ecl2ImexGlobals.LGRDefStruct
        Dim iVar() As Integer
        Dim zNxFinLine As String
        Dim zNyFinLine As String
        Dim zNzFinLine As String
        Dim zIjkFunctionDir As String
        Dim vString() As String
        Dim jEnd, kEnd, nEnd As Integer
        Dim jI_L, jJ_L, jK_L As Integer

        ' qOK stays False until the last line, so every early Exit Sub and the Failure path
        ' report failure to the caller.
        qOK = False
        On Error GoTo Failure

        Dim zVariable As String = ""
        Dim zTmpLine As String = ""
        Dim zTmp As String = ""
        Dim zRefIJK As String = ""
        Dim zArgMODEL As String = ""
        Dim zEmbedded As String = ""
        Dim zArgument As String = ""
        Dim zArg(0) As String
        Dim zGridType As String = "CARTESIAN"
        Dim zNXRef As String = ""
        Dim zNYRef As String = ""
        Dim zNZRef As String = ""
        Dim zIRef As String = ""
        Dim zJRef As String = ""
        Dim zKRef As String = ""
        Dim zNewline As String = ""
        Dim zLevel As String = ""
        Dim zLine As String = ""
        Dim qSpecialBof As Boolean = False
        Dim qDX As Boolean = False
        Dim qDY As Boolean = False
        Dim qDZ As Boolean = False
        Dim zErrMsg As String = ""
        Dim dVal() As Single = {0.0}
        Dim dCoord() As Single = {0.0}
        Dim iGO_L(2) As Integer
        Dim iPo_L(2) As Integer
        Dim iGT_L(2) As Integer

        ' Only iC1 and iC2 are used from here: iC2 is the first scanned line, and iC1 is the
        ' keyword reference passed to flagging and TransLateUnknown.
        Call getEclipseKeywordLimits(iPos, iC1, iC2, nLines_L, iC3, qOK_L)
        '2 passes 
        Dim qAgain As Boolean = False
        ' Pass 1 needs the whole block in view before writing anything. The NXFIN..HZFIN flags
        ' it sets are never reset, so when pass 2 reaches the definition line it already knows
        ' whether the refinement is uniform or variable.
        For iPass As Integer = 1 To 2
            qVar = True
            ' Once pass 1 sets qAgain, pass 2 is skipped and the keyword goes to
            ' TransLateUnknown below.
            If Not qAgain Then
                If iPass = 2 Then
                    Call FlagKeywordAsTransLated(ppK, iC1, nTrans, nTransKey, qOK_L)
                Else
                    ' The limit from getEclipseKeywordLimits is replaced by the deck length,
                    ' so pass 1 scans until a terminator. Pass 2 keeps the nLines_L that pass
                    ' 1 left.
                    nLines_L = UBound(zEclipse_AG) + 1
                End If
                ' l is 1-based while zEclipse_AG is 0-based, hence l - 1.
                For l = iC2 To nLines_L
                    zVariable = zEclipse_AG(l - 1)
                    ' And binds tighter than Or, so only PROPS depends on iPass = 1. The other
                    ' terminators end the scan in both passes.
                    If zVariable = "CARFIN" Or
                       zVariable = "ENDFIN" Or
                       zVariable = "RADFIN" Or
                       zVariable = "RADFIN4" Or
                       zVariable = "EDIT" Or
                       zVariable = "PROPS" And iPass = 1 Then
                        nLines_L = l - 1
                        Exit For
                    End If
                    ' Comments are copied only in pass 2, so they are not written twice.
                    If checkIfCommentLine(zVariable) Then
                        If iPass = 2 Then
                            Call TransLateCommentsToImex(qComments, l + 1, l, zImexGrid_AG, nImexGrid_G, mImexGrid_G, nTrans, qOK_L)
                        End If
                    Else 'not a comment
                        Select Case zVariable
                            Case "NXFIN"
                                iNXFIN = getIntArgArrFromKeyLine(l, qOK_L, 1)
                                ' A read failure jumps to Failure, and qOK stays False.
                                If Not qOK_L Then GoTo Failure
                                qNxFin = True
                            Case "NYFIN"
                                iNYFIN = getIntArgArrFromKeyLine(l, qOK_L, 1)
                                If Not qOK_L Then GoTo Failure
                                qNyFin = True
                            Case "NZFIN"
                                iNZFIN = getIntArgArrFromKeyLine(l, qOK_L, 1)
                                If Not qOK_L Then GoTo Failure
                                qNzFin = True
                            Case "HXFIN"
                                zNXFIN = getStringArgArrFromKeyLine(l, qOK_L, 1)
                                If Not qOK_L Then GoTo Failure
                                qHxFin = True
                            Case "HYFIN"
                                zNYFIN = getStringArgArrFromKeyLine(l, qOK_L, 1)
                                If Not qOK_L Then GoTo Failure
                                qHyFin = True
                            Case "HZFIN"
                                zNZFIN = getStringArgArrFromKeyLine(l, qOK_L, 1)
                                If Not qOK_L Then GoTo Failure
                                qHzFin = True
                            Case Else
                        End Select
                        If Not qAgain Then
                            '
                            '     Look for LGR definition Variable,Parent,I Moles,J Moles etc
                            '
#Region " ***** PROCESS THE LGR GRID DEFINITION LINE *****"
                            ' qVar is True only for the first non-comment line of each pass,
                            ' which is taken as the definition line.
                            If qVar Then
                                Call processEclipseArgumentLine(zVariable, zArg, nSlash, qOK_L)
                                If zKey = "CARFIN" Then
                                    ' With nSlash of at least 10, fields 0-9 are name, I1, I2,
                                    ' J1, J2, K1, K2, NX, NY, NZ. Assigning a field to an
                                    ' Integer converts the text, and a non-numeric field
                                    ' raises an error that lands in Failure.
                                    If nSlash >= 10 Then
                                        zLGRName = zArg(0)
                                        iI1 = zArg(1)
                                        iI2 = zArg(2)
                                        iJ1 = zArg(3)
                                        iJ2 = zArg(4)
                                        iK1 = zArg(5)
                                        iK2 = zArg(6)
                                        iNX = zArg(7)
                                        iNY = zArg(8)
                                        iNZ = zArg(9)
                                    End If
                                    ' Field 11 is the parent only when nSlash is exactly 12;
                                    ' otherwise the refinement belongs to GLOBAL.
                                    If (nSlash = 12) Then
                                        zParent = zArg(11)
                                    Else
                                        zParent = "GLOBAL"
                                    End If
                                    zGridType = "CARTESIAN"
                                ElseIf zKey = "RADFIN" Then
                                    If nSlash >= 8 Then
                                        zLGRName = zArg(0)
                                        iI1 = zArg(1)
                                        iI2 = iI1
                                        iJ1 = zArg(2)
                                        iJ2 = iJ1
                                        iK1 = zArg(3)
                                        iK2 = zArg(4)
                                        iNX = zArg(5)
                                        iNY = zArg(6)
                                        iNZ = zArg(7)
                                    End If
                                    If (nSlash = 13) Then
                                        zParent = zArg(12)
                                    Else
                                        zParent = "GLOBAL"
                                    End If
                                    zGridType = "RADIAL"
                                Else
                                    ' Any other key cannot be translated here. Because of the
                                    ' guard above, qAgain then stays set for the rest of the
                                    ' block.
                                    qAgain = True
                                End If
                            End If
#End Region

                            ' In pass 1 the definition line is only consumed. Each later line
                            ' that is a recognized keyword, but neither an LGR grid keyword
                            ' nor NXFIN..HZFIN, marks the block as untranslatable.
                            If iPass = 1 Then
                                If qVar Then
                                    qVar = False
                                Else
                                    Call checkIfKeyWord(zVariable, iKey, iLevel, iKeyRec, IsSect_G, qOK_L)
                                    If iKey > 0 Then
                                        If Not checkLGRGridKeywords(zVariable) Then
                                            If zVariable = "NXFIN" Or
                                               zVariable = "NYFIN" Or
                                               zVariable = "NZFIN" Or
                                               zVariable = "HXFIN" Or
                                               zVariable = "HYFIN" Or
                                               zVariable = "HZFIN" Then
                                                qAgain = False
                                            Else
                                                qAgain = True
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                '
                                'Determine the number of neighbours for each new block when refining into smaller sectors
                                '
                                If qVar Then
                                    ' This is floating division rounded to Integer, with
                                    ' halves going to the even value. Example: NX = 6 over I
                                    ' 3..4 gives 3 per parent block, while NX = 5 over 2
                                    ' blocks gives 2 and triggers the warning. A zero-width
                                    ' range raises an error that jumps to Failure.
                                    nPresI = iNX / (iI2 - iI1 + 1)
                                    If iNX Mod (iI2 - iI1 + 1) <> 0 Then
                                        zLine = "WARNING: It is not allowed to refine " & (iI2 - iI1 + 1) & " blocks into " & nPresI & " in the i direction."
                                        If (Not qSilent_G) Then
                                            MsgBox(zLine)
                                        End If
                                        Call DataImporterDebug("DEBUG", zLine, qOK_L)
                                    End If

                                    nPresJ = iNY / (iJ2 - iJ1 + 1)
                                    If iNY Mod (iJ2 - iJ1 + 1) <> 0 Then
                                        zLine = "WARNING: It is not allowed to refine " & (iJ2 - iJ1 + 1) & " blocks into " & nPresJ & " in the j direction."
                                        If (Not qSilent_G) Then
                                            MsgBox(zLine)
                                        End If
                                        Call DataImporterDebug("DEBUG", zLine, qOK_L)
                                    End If

                                    nPresK = iNZ / (iK2 - iK1 + 1)
                                    If iNZ Mod (iK2 - iK1 + 1) <> 0 Then
                                        zLine = "WARNING: It is not allowed to refine " & (iK2 - iK1 + 1) & " blocks into " & nPresK & " in the k direction."
                                        If (Not qSilent_G) Then
                                            MsgBox(zLine)
                                        End If
                                        Call DataImporterDebug("DEBUG", zLine, qOK_L)
                                    End If

                                    nPresIJ = nPresI * nPresJ
                                    nPresIJK = nPresIJ * nPresK
                                    zNXRef = nPresI.ToString
                                    zNYRef = nPresJ.ToString
                                    zNZRef = nPresK.ToString

                                    nelems1 = iNX * iNY * iNZ

                                    ' Uniform refinement: no NXFIN..HZFIN keyword was seen
                                    ' anywhere in the block during pass 1.
                                    If Not (qNxFin Or qNyFin Or qNzFin Or qHxFin Or qHyFin Or qHzFin) Then
                                        ' A refinement inside another LGR is written one
                                        ' parent block at a time. Each I,J,K is passed through
                                        ' TransLateEclipseLGRLocation before the *REFINE line
                                        ' is built.
                                        If zParent <> "GLOBAL" Then
                                            'this is treating one block by one block
                                            For i1 = iI1 To iI2
                                                For j1 = iJ1 To iJ2
                                                    For k1 = iK1 To iK2
                                                        iGO_L(0) = Val(i1)
                                                        iGO_L(1) = Val(j1)
                                                        iGO_L(2) = Val(k1)
                                                        Call TransLateEclipseLGRLocation(zParent, iGO_L, iPo_L, iGT_L)
                                                        ' These are ';'-separated tokens for
                                                        ' TransLateTokenToImex.
                                                        zTmp = "*REFINE;" & iPo_L(0).ToString & " " & iPo_L(1).ToString & " " & iPo_L(2).ToString & " / " & iGT_L(0).ToString & " " & iGT_L(1).ToString & " " & iGT_L(2).ToString
                                                        zRefIJK = " into ;" & zNXRef.ToString & ";" & zNYRef.ToString & ";" & zNZRef.ToString
                                                        zTmp &= ";" & zRefIJK

                                                        ' TRANSLATE LINE
                                                        zArgMODEL = ""
                                                        iArg = 0
                                                        Call TransLateTokenToImex(0, 0, 0, zTmp, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)
                                                        qVar = False
                                                        '  FLAG KEYWORD AS TRANSLATED
                                                        Call FlagLineAsTransLated(l, nTrans, qOK_L)
                                                    Next
                                                Next
                                            Next
                                        Else
                                            ' refine into the same parent which is global
                                            If (iI2 > iI1) Then
                                                zIRef = iI1.ToString & ":" & iI2.ToString
                                            Else
                                                zIRef = iI1.ToString
                                            End If
                                            If (iJ2 > iJ1) Then
                                                zJRef = iJ1.ToString & ":" & iJ2.ToString
                                            Else
                                                zJRef = iJ1.ToString
                                            End If
                                            If (iK2 > iK1) Then
                                                zKRef = iK1.ToString & ":" & iK2.ToString
                                            Else
                                                zKRef = iK1.ToString
                                            End If

                                            zTmp = "*REFINE;" & zIRef & ";" & zJRef & ";" & zKRef
                                            zRefIJK = " into ;" & zNXRef.ToString & ";" & zNYRef.ToString & ";" & zNZRef.ToString
                                            ' RADFIN refinements are marked *HYBRID.
                                            If zKey = "RADFIN" Then
                                                zRefIJK = zRefIJK & " *HYBRID"
                                            End If
                                            zTmp &= ";" & zRefIJK

                                            ' TRANSLATE LINE
                                            zArgMODEL = ""
                                            iArg = 0
                                            Call TransLateTokenToImex(0, 0, 0, zTmp, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)
                                            qVar = False
                                            '  FLAG KEYWORD AS TRANSLATED
                                            Call FlagLineAsTransLated(l, nTrans, qOK_L)
                                        End If
                                    Else
                                        'refine into variable sectors 
                                        'need to decompose the size of each sector from NX,NY,NZ 
                                        If Not qSpecialBof Then
                                            If Not qNxFin Then
                                                ReDim iNXFIN(iI2 - iI1)
                                                For i = 0 To iI2 - iI1
                                                    iNXFIN(i) = nPresI
                                                Next
                                            End If
                                            If Not qNyFin Then
                                                ReDim iNYFIN(iJ2 - iJ1)
                                                For j = 0 To iJ2 - iJ1
                                                    iNYFIN(j) = nPresJ
                                                Next
                                            End If
                                            If Not qNzFin Then
                                                ReDim iNZFIN(iK2 - iK1)
                                                For k = 0 To iK2 - iK1
                                                    iNZFIN(k) = nPresK
                                                Next
                                            End If
                                            qSpecialBof = True
                                            qVar = False
                                        End If
                                    End If

                                    '
                                    ' Save LGR defined;Parent;N Moles;etc... in LGRDef structure
                                    '
                                    iVar = New Integer() {iI1, iI2, iJ1, iJ2, iK1, iK2, iNX, iNY, iNZ}
                                    zLgrDefStruct.iCarfin = iVar
                                    If qNxFin Then
                                        iVar = iNXFIN
                                    Else
                                        iVar = New Integer() {-1}
                                    End If
                                    zLgrDefStruct.iNxFin = iVar

                                    If qNyFin Then
                                        iVar = iNYFIN
                                    Else
                                        iVar = New Integer() {-1}
                                    End If
                                    zLgrDefStruct.iNyFin = iVar

                                    If qNzFin Then
                                        iVar = iNZFIN
                                    Else
                                        iVar = New Integer() {-1}
                                    End If
                                    zLgrDefStruct.iNzFin = iVar
                                    xLGRDef_G.Add(zLGRName, zLgrDefStruct)
                                Else
                                    '
                                    '  GRID KEYWORDS - PROCESS THEM -  CONTINUE ON TO NEXT LINE
                                    '
                                    If checkLGRGridKeywords(zVariable) Then
#Region " ***** CHECK FOR INRAD TO FLAG WHETHER GRID IS IN RADIAL COORDINATE ***** "
                                        ' INRAD advances iPos to the next keyword and reads
                                        ' its data lines. Each line that is not blank, not '/'
                                        ' and not a comment becomes "*HYBRID *RW value".
                                        If zVariable = "INRAD" Then
                                            iPos = iPos + 1
                                            Call getEclipseKeywordLimits(iPos, iC1, iC4, iC5, iC3, qOK_L)
                                            For l2 = iC4 To iC5
                                                zVariable = zEclipse_AG(l2 - 1).Trim()
                                                If zVariable <> "" Then
                                                    If zVariable.Substring(0, 1) <> "/" Then
                                                        If Not checkIfCommentLine(zVariable) Then
                                                            Call processEclipseArgumentLine(zVariable, zArg, nSlash, qOK_L)
                                                            zTmpLine = "*HYBRID *RW " & zArg(0)
                                                            Call TransLateToken(0, 0, 0, zTmpLine, "", 0, "", 2, iLevel, iField, qOK_L)
                                                            Call FlagLineAsTransLated(l2, nTrans, qOK_L)
                                                        End If
                                                    End If
                                                End If
                                            Next l2
#End Region
                                        Else
#Region " ***** PROCESS OTHER LGR GRID KEYWORDS ***** "
                                            ' ZCORN and COORD are taken only when qZCORN_AG(0)
                                            ' or qCOORD_AG(0) is set. Every other grid keyword
                                            ' goes to TransLateUnknown.
                                            If zVariable = "PERMX" Or
                                               zVariable = "PERMY" Or
                                               zVariable = "PERMZ" Or
                                               zVariable = "PERMR" Or
                                               zVariable = "PERMTHT" Or
                                               zVariable = "PORO" Or
                                               zVariable = "EQUALS" Or
                                               zVariable = "BOX" Or
                                               zVariable = "ACTNUM" Or
                                               zVariable = "NTG" Or
                                               zVariable = "DZ" Or
                                               zVariable = "DR" Or
                                               (zVariable = "ZCORN" And qZCORN_AG(0)) Or
                                               (zVariable = "COORD" And qCOORD_AG(0)) Then 'this part only relate to specific grid inputs: 
                                                ' iPos advances once per grid keyword met in the
                                                ' block, so it follows the keyword sequence of the
                                                ' deck.
                                                iPos = iPos + 1
                                                Call recordEclipseLGRKeysGRID(qComments, zVariable, zLGRName, iPos, l, iI1, iI2, iJ1, iJ2, iK1, iK2, iNX, iNY, iNZ, nTrans, nTransKey, qOK_L)
                                            Else
                                                iPos = iPos + 1
                                                Call TransLateUnknown(iPos, iC1, 2, nTrans, qOK_L)
                                            End If
#End Region
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next 'goes through all lines in the section
            End If
        Next iPass

        '
        'Determine the number of neighbours for each new block when refining into smaller sectors
        '
        If (qNxFin Or qNyFin Or qNzFin Or qHxFin Or qHyFin Or qHzFin) And Not qAgain Then
            If qHxFin Then
                iHX = getIntCumTot(iNXFIN, qOK_L)
            End If
            If Not qOK_L Then Exit Sub
            If qHyFin Then
                iHY = getIntCumTot(iNYFIN, qOK_L)
            End If
            If Not qOK_L Then Exit Sub
            If qHzFin Then
                iHZ = getIntCumTot(iNZFIN, qOK_L)
            End If
            If Not qOK_L Then Exit Sub

            ' An axis bound is 0, meaning one statement over the whole "I1:I2" range, when
            ' that axis has no N keyword and an H keyword is given on another axis.
            ' Otherwise the bound is one statement per parent column. Example: NXFIN only,
            ' over I 3..5, gives bound 2 and emits I = 3, 4 and 5 with their own counts.
            jEnd = If(Not qNxFin And (qHyFin Or qHzFin), 0, UBound(iNXFIN))
            kEnd = If(Not qNyFin And (qHxFin Or qHzFin), 0, UBound(iNYFIN))
            nEnd = If(Not qNzFin And (qHxFin Or qHyFin), 0, UBound(iNZFIN))
            For jK_L = 0 To nEnd
                For jJ_L = 0 To kEnd
                    For jI_L = 0 To jEnd
                        qDX = False
                        qDY = False
                        qDZ = False
                        ' With a bound of 0, the range form is used and only element 0 of the
                        ' count array applies.
                        If (jEnd) <> 0 Then
                            zIRef = (iI1 + jI_L).ToString
                        Else
                            zIRef = iI1.ToString & ":" & iI2.ToString
                        End If
                        If (kEnd) <> 0 Then
                            zJRef = (iJ1 + jJ_L).ToString
                        Else
                            zJRef = iJ1.ToString & ":" & iJ2.ToString
                        End If
                        If (nEnd) <> 0 Then
                            zKRef = (iK1 + jK_L).ToString
                        Else
                            zKRef = iK1.ToString & ":" & iK2.ToString
                        End If
                        zNXRef = iNXFIN(jI_L).ToString.Trim
                        zNYRef = iNYFIN(jJ_L).ToString.Trim
                        zNZRef = iNZFIN(jK_L).ToString.Trim
                        zTmp = "*REFINE;" & zIRef & ";" & zJRef & ";" & zKRef
                        zRefIJK = "into;" & zNXRef & ";" & zNYRef & ";" & zNZRef
                        zTmp &= ";" & zRefIJK

                        zArgMODEL = ""
                        iArg = 0
                        Call TransLateTokenToImex(0, 0, 0, zTmp, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)

                        ' A *DI ... *IVAR line is written only when buildIJKVar sets qDX. An
                        ' error in it ends the method with qOK False.
                        If qHxFin Then
                            zIjkFunctionDir = Nothing
                            Call buildIJKVar(iHX, zNXFIN, jI_L, zIjkFunctionDir, qDX, qOK_L)
                            If Not qOK_L Then Exit Sub
                            If qDX Then
                                zNxFinLine = "*DI;*RG;" & zIRef & ";" & zJRef & ";" & zKRef & ";*IVAR;" & zIjkFunctionDir.Trim
                                Call TransLateTokenToImex(0, 0, 0, zNxFinLine, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)
                            End If
                        End If
                        If qHyFin Then
                            zIjkFunctionDir = Nothing
                            Call buildIJKVar(iHY, zNYFIN, jJ_L, zIjkFunctionDir, qDY, qOK_L)
                            If Not qOK_L Then Exit Sub
                            If qDY Then
                                zNyFinLine = "*DJ;*RG;" & zIRef & ";" & zJRef & ";" & zKRef & ";*JVAR;" & zIjkFunctionDir.Trim
                                Call TransLateTokenToImex(0, 0, 0, zNyFinLine, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)
                            End If
                        End If

                        If qHzFin Then
                            zIjkFunctionDir = Nothing
                            Call buildIJKVar(iHZ, zNZFIN, jK_L, zIjkFunctionDir, qDZ, qOK_L)
                            If Not qOK_L Then Exit Sub
                            If qDZ Then
                                zNzFinLine = "*DK;*RG;" & zIRef & ";" & zJRef & ";" & zKRef & ";*KVAR;" & zIjkFunctionDir.Trim
                                Call TransLateTokenToImex(0, 0, 0, zNzFinLine, zArgMODEL, iArg, zArgument, zImexGridKeys_AG, nImexGridKeys_G, mImexGridKeys_G, zImexGrid_AG, nImexGrid_G, mImexGrid_G, iLevel, iField, qOK_L)
                            End If
                        End If
                        ' A blank line separates each refined block's statements in the IMEX
                        ' grid section.
                        vString = {""}
                        Call InsertLinesinIMEX(vString, 1, zImexGrid_AG, nImexGrid_G, mImexGrid_G, qOK_L)
                    Next
                Next
            Next
        End If

        'problem with ECLIPSE FORMAT DEFINITION    
        If qAgain Then
            Call TransLateUnknown(iPos, iC1, 2, nTrans, qOK_L)
            qTrans = False
        Else
            'everything went well process and flag key as processed
            'record Grid name
            'record Dimensions  
            Call setGridDimensions(zLGRName, zGridType, iNX, iNY, iNZ, qOK_L)
            If Not qOK_L Then
                Exit Sub
            End If
            Call setGridParentData(zLGRName, zParent, iI1, iI2, iJ1, iJ2, iK1, iK2, qOK_L)
            If Not qOK_L Then Exit Sub
            qTrans = True
        End If

        ' DoEvents lets the report box repaint during a long conversion.
        If Not qSilent_G Then
            Call UpdateMessage(frmECL.Controls("txtReport"), "** Completed: ", zKey & " block for '" & zLGRName & "'**")
            Call Application.DoEvents()
        End If
        qOK = True
Finish:
        Exit Sub

Failure:
        ' Errors are logged and not rethrown. Resume Finish clears the error state and leaves
        ' qOK False.
        Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysLGR", qOK_L)
        Resume Finish
    End Sub

    ''' <summary>
    ''' LGR property keywords produce no output here. They are only reported as translated.
    ''' </summary>
    Public Sub TransLateEclipseKeysLGRProps(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qTrans As Boolean, ByRef qOK As Boolean)
        qTrans = True
    End Sub
End Module
