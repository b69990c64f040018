' Translates the COMPDAT, COMPDATL and WELLCOMP completion keywords into *PERF perforation data.
' Each routine reads its keyword's line range from the module's source line array and hands
' comment lines to the comment translator. It then parses and defaults every data line and, for
' matching entries of the global well-name table, builds a *GEOMETRY line, a *PERF header and one
' location row per layer. The rows and their parts go to UpdatePerfList or UpdateNEWPerfList, and
' each match also updates the local well list and sets qNewPerf_G. The keyword is flagged as
' translated before its lines are scanned, each data line is flagged after it is handled, and any
' runtime error is logged and leaves qOK False.
Imports MemoryCopy

Partial Module Eclipse2ImexSCHEDULE
    ''' <summary>
    ''' Translate the Eclipse COMPDAT data and write to Imex File.
    ''' </summary>
    ''' <param name="zKey">Eclipse keyword</param>
    ''' <param name="nTransKey">no. translated keywords in section</param>
    ''' <param name="qNewStore">store each layer through UpdateNEWPerfList (TransLateEclipseKeyNEWCOMPDAT)</param>
    Sub TransLateEclipseKeyCOMPDAT(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean, Optional ByVal qNewStore As Boolean = False)

        ' qOK stays False unless the whole scan completes; any runtime error jumps to L1, which
        ' logs it and leaves through L0 without reaching the line that sets it True.
        qOK = False
        On Error GoTo L1

        Dim e As Double, n As Double
        Dim d As Double
        Dim dWI As Double
        Dim dWIVal As Double

        Dim nArgX As Integer
        Dim mArgX As Integer 'max no. of args for key
        Dim iBlank As Integer

        Dim iLine As Integer

        Dim JTW As Integer
        Dim qLGR As Boolean
        Dim nLoop As Integer

        Dim iArg1 As Integer
        Dim iArgx As Integer
        Dim iFlag As Integer
        Dim iCall As Integer
        Dim iK, iK1, iK2 As Integer
        Dim nHalf As Integer

        Dim qgrid As Boolean
        Dim qWI As Boolean
        Dim qKH As Boolean
        Dim qErr As Boolean
        Dim n2 As Integer
        Dim zKword As String = ""

        Dim zTrans As String = ""
        Dim zList As String = ""
        Dim zLine As String = ""

        Dim zWell As String = ""
        Dim zWellRoot As String = ""

        Dim zOptions As String = ""
        Dim zCol As String = ""
        Dim zRow As String = ""
        Dim zLayer As String = ""
        Dim zD_kh As String = ""
        Dim zD_S As String = ""
        Dim zWI As String = ""
        Dim zD_Open As String = ""
        Dim zD_Diam As String = ""
        Dim zD_F As String = ""
        Dim zD_P As String = ""
        Dim zComment As String = ""
        Dim zSatNum As String = ""
        Dim zD_Layer As String = ""
        Dim zGeometry As String = ""
        Dim zPerf As String = ""
        Dim zLocation As String = ""
        Dim zRes As String = ""
        Dim zLGL As String = ""
        Dim zLocalLocation As String = ""
        ' Three-element I, J, K triples used only for COMPDATL: the cell inside the named
        ' refinement, its translated position, and its parent cell; LGR_Size receives the first
        ' triple of a nested location.
        Dim LGR_Cell(2) As Integer
        Dim LGR_To_Global(2) As Integer
        Dim Parent_Cell(2) As Integer
        Dim LGR_Size(2) As Integer

        ' One defaulted record: COMPDAT uses indexes 0 to 12, and COMPDATL uses up to 13 because
        ' the refinement name at index 1 shifts every later item up by JTW.
        Dim aEDat(13) As String 'eclipse data
        Dim aDef(13) As String
        Dim aUpDat(13) As String 'defaults

        '*GRID
        zOptions = ""
        zTrans = ""

        '*COMPDAT col row lay lay OPEN/SHUT wellbore_diam kH skin Ac

        '1	WELL NAME
        '2	GRID LOCATION I
        '3	GRID LOCATION J
        '4	GRID LOCATION K upper
        '5	GRID LOCATION k lower
        '6	OPEN-SHUT FLAG
        '7	Sat. table regn. no.
        '8	CONNECTION TRANSMISSIBILITY FACTOR
        '9	WELLBORE DIAM
        '10	KH substitution for internal wi calc
        '11	SKIN DAMAGE

        'COMPDATL has the same keyword syntax as COMPDAT, with the LGR name added after the well name.

        Call getEclipseKeywordLimits(iPos, iArgx, mArgX, iFlag, iArg1, qErr)
        ' getEclipseKeywordLimits supplies mArgX to iFlag, the line numbers scanned below, and
        ' iArg1, which must be positive for any data to be read; the keyword is flagged here, and
        ' each data line is flagged separately inside the loop.
        Call FlagKeywordAsTransLated(iPos, iArgx, nTrans, nTransKey, qErr)

        '********************************************************************************************************************

        If iArg1 > 0 Then
            zKword = "*PERF"
            For iLine = mArgX To iFlag
                ' iLine counts from 1 while zEclipse_AG is indexed from 0, hence the minus one.
                zLine = zEclipse_AG(iLine - 1)

                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qErr)
                Else
                    ' Splits the line into items in aDef and their count in n2; a line with no
                    ' items is only flagged as translated.
                    Call processEclipseArgumentLine(zLine, aDef, n2, qErr)
                    'n2 = no. data items on line

                    If n2 > 0 Then
                        If zKey = "COMPDAT" Then
                            qLGR = False
                            JTW = 0
                        ElseIf zKey = "COMPDATL" And (IsNumeric(aDef(5)) Or IsNumeric(aDef(6)) = False Or IsNumeric(aDef(1)) = False) Then
                            qLGR = True
                            JTW = 1
                        Else
                            qLGR = False
                            JTW = 0
                        End If

                        If JTW = 0 Then
                            'COMPDAT
                            aUpDat(0) = "*"
                            aUpDat(1) = "*"
                            aUpDat(2) = "*"
                            aUpDat(3) = "*"
                            aUpDat(4) = "*"
                            aUpDat(5) = "OPEN"
                            aUpDat(6) = "*"
                            aUpDat(7) = "*"
                            aUpDat(8) = "*"
                            aUpDat(9) = "-1.0"
                            aUpDat(10) = "0.0"
                            aUpDat(11) = "*"
                            aUpDat(12) = "Z"

                        ElseIf JTW = 1 Then
                            'COMPDATL
                            'the LGR name follows the well name, such that there will be
                            'typically 14 args

                            aUpDat(0) = "*"
                            aUpDat(1) = "*"
                            aUpDat(2) = "*"
                            aUpDat(3) = "*"
                            aUpDat(4) = "*"
                            aUpDat(5) = "*"
                            aUpDat(6) = "OPEN"
                            aUpDat(7) = "*"
                            aUpDat(8) = "*"
                            aUpDat(9) = "*"
                            aUpDat(10) = "-1.0"
                            aUpDat(11) = "0.0"
                            aUpDat(12) = "*"
                            aUpDat(13) = "Z"
                        End If

                        ' aEDat, read from here on, is built from the n2 parsed items and these
                        ' defaults; 14 matches the size of both arrays.
                        Call upDateArguments(aDef, n2, aUpDat, 14, aEDat, qErr)

                        'GEOMETRY
                        zWell = aEDat(0)

                        ' Each name returned by getWellNames is compared with zWellRoot, and qgrid
                        ' decides below whether more than one table entry may take this record.
                        qgrid = WellNameRoot(zWell, zWellRoot, nArgX)

                        ' nLoop is 1-based, so nLoop - 1 indexes vWellData_AG for the matched
                        ' well.
                        For nLoop = 1 To nWellNames_G

                            Call getWellNames(nLoop, qgrid, nArgX, zWell, zList, qErr)

                            If zList = zWellRoot Then
                                'specify default values

                                zOptions = aEDat(12 + JTW).ToUpper()
                                ' Only the first of X, Y or Z found counts, tested in that order,
                                ' so 'XZ' gives *I; text with none of them leaves no direction on
                                ' the *GEOMETRY line.
                                If InStr(1, zOptions, "X") > 0 Then
                                    zOptions = "*I "
                                ElseIf InStr(1, zOptions, "Y") > 0 Then
                                    zOptions = "*J "
                                ElseIf InStr(1, zOptions, "Z") > 0 Then
                                    zOptions = "*K "
                                Else
                                    zOptions = ""
                                End If

                                Call UpdateLocalWellList(zWell, zWellList_AG, iWellList_AG, nWellList_G)

                                ' Raised for every record that matches a well; nothing in this
                                ' file resets it.
                                qNewPerf_G = True

                                zD_Diam = aEDat(8 + JTW)
                                ' The item is a diameter, so half is written as the radius: 0.3
                                ' becomes 0.15. A defaulted or non-numeric diameter writes 0.5.
                                If IsNumeric(zD_Diam) Then
                                    d = 0.5 * Val(zD_Diam)
                                    zD_Diam = d.ToString

                                Else
                                    zD_Diam = "0.5"
                                End If

                                ' Both handled keys write 0.37 as the second *GEOMETRY value; 0.5
                                ' is used only when zKey is neither.
                                If zKey = "COMPDAT" Then
                                    zD_F = " 0.37 "
                                ElseIf zKey = "COMPDATL" Then
                                    zD_F = " 0.37 "
                                Else
                                    zD_F = " 0.5 "
                                End If

                                zD_P = " 1.0 "
                                zD_Open = aEDat(10 + JTW)

                                zD_kh = aEDat(7 + JTW)
                                'the following checks whether a connection transmissibility factor is given, ie. written as "*WI  <value>"
                                qWI = False
                                ' A positive transmissibility factor means the record gives the
                                ' well index directly: the *GEOMETRY line is then left empty, and
                                ' the value is converted and written under *WI.
                                If IsNumeric(zD_kh) Then
                                    If Val(zD_kh) > 0 Then
                                        qWI = True
                                    End If
                                End If

                                If qWI Then
                                    zTrans = ""
                                Else
                                    ' With direction Z, diameter 0.3 and the default 0.0 at index
                                    ' 10+JTW this gives '*GEOMETRY *K 0.15 0.37  1.0 0.0'.
                                    zTrans = "*GEOMETRY " & zOptions & zD_Diam
                                    zTrans = zTrans & zD_F & zD_P & zD_Open
                                End If
                                zGeometry = zTrans

                                zD_S = aEDat(1 + JTW)

                                zD_Layer = aEDat(2 + JTW)
                                If zD_S = "*" Or Val(zD_S) <= 0 Then
                                    zD_S = vWellData_AG(3, nLoop - 1)
                                End If
                                If zD_Layer = "*" Or Val(zD_Layer) <= 0 Then
                                    zD_Layer = vWellData_AG(4, nLoop - 1)
                                End If

                                ' Val of '*' is 0, so a defaulted layer range runs the layer loop
                                ' once with K = 0; an upper layer above the lower one runs it zero
                                ' times.
                                iK1 = CInt(Val(aEDat(3 + JTW)))
                                iK2 = CInt(Val(aEDat(4 + JTW)))

                                zWI = aEDat(9 + JTW)
                                qKH = False
                                ' KH is used only when positive, so the -1.0 default never selects
                                ' *KH.
                                If IsNumeric(zWI) Then
                                    If Val(zWI) > 0 Then
                                        qKH = True
                                    End If
                                End If

                                'use this section to set cell status to OPEN or CLOSED
                                If String.IsNullOrEmpty(aEDat(5 + JTW)) Then
                                    iBlank = 0
                                Else
                                    iBlank = aEDat(5 + JTW).Length
                                End If

                                If iBlank > 1 Then
                                    zCol = aEDat(5 + JTW).Trim.Substring(0, 2).ToUpper
                                Else
                                    zCol = aEDat(5 + JTW).Trim.Substring(0, iBlank).ToUpper
                                End If

                                ' The tests run in order, so 'O' wins over 'S' and 'A'. 'AU' has
                                ' neither O nor S and maps to *AUTO, and any other text, empty
                                ' included, becomes *CLOSED.
                                If InStr(1, zCol, "O") > 0 Then
                                    zCol = "*OPEN"
                                ElseIf InStr(1, zCol, "S") > 0 Then
                                    zCol = "*CLOSED"
                                ElseIf InStr(1, zCol, "A") > 0 Then
                                    zCol = "*AUTO"
                                Else
                                    'default to being closed
                                    zCol = "*CLOSED"
                                End If

                                zSatNum = aEDat(6 + JTW)
                                ' A defaulted or non-positive saturation table number leaves its
                                ' column empty.
                                If zSatNum = "*" Or Val(zSatNum) <= 0 Then
                                    zSatNum = ""
                                End If

                                zComment = aEDat(11 + JTW) 'SKIN

                                ' Only a negative value is kept: it is converted as a DFAC
                                ' quantity into zUnits_G, and its presence adds *TURB to the *GEOA
                                ' header. Zero, a positive value or '*' leaves the column empty.
                                If zComment = "*" Or Val(zComment) >= 0 Then
                                    zComment = ""
                                Else
                                    e = CDbl(zComment)
                                    e = convertValue("DFAC", "", zUnits_G, e)
                                    zComment = e.ToString
                                End If

                                If qWI Then
                                    'Replace KH with the WI values
                                    zTrans = zKword & " *WI "
                                    ' The raw factor, numeric and positive as qWI requires, goes
                                    ' through setWIValue with the 1.0 held in zD_P. The formatted
                                    ' result replaces the item in aEDat, so both the row and the
                                    ' store see the converted value.
                                    n = CDbl(zD_kh)
                                    dWI = CDbl(zD_P)

                                    Call setWIValue(n, dWI, zUnits_G, dWIVal, qErr)

                                    'After conversion to internal units
                                    aEDat(7 + JTW) = MatFormat(dWIVal)
                                Else
                                    ' Without a WI the header is *KH when a positive KH is given,
                                    ' otherwise *GEOA, with *TURB added when zComment holds a
                                    ' converted value.
                                    If qKH Then
                                        zTrans = zKword & " *KH "
                                    Else
                                        If zComment = "" Then
                                            zTrans = zKword & " *GEOA "
                                        Else
                                            zTrans = zKword & " *GEOA *TURB "
                                        End If
                                    End If
                                End If  'qWI

                                zPerf = zTrans

                                ' One row per layer, from the upper K to the lower K.
                                For iK = iK1 To iK2
                                    If QDPORO_G Then
                                        ' With dual porosity, layers above half of NDIVIZ_G are
                                        ' renumbered into the lower half and tagged FR, and the
                                        ' rest are tagged MT; with NDIVIZ_G = 20, K 7 stays 7 MT
                                        ' and K 13 becomes 3 FR.
                                        nHalf = NDIVIZ_G \ 2
                                        iCall = iK
                                        If iCall > nHalf Then
                                            iCall = iCall - nHalf
                                            zLayer = "FR"
                                        Else
                                            zLayer = "MT"
                                        End If
                                    Else
                                        iCall = iK
                                    End If

                                    zRow = iCall.ToString

                                    If zKey = "COMPDAT" Then
                                        ' Plain COMPDAT rows give the global I J K, for example '3
                                        ' 4 5', followed by MT or FR under dual porosity.
                                        zLocation = zD_S & " " & zD_Layer & " " & zRow
                                        If QDPORO_G Then
                                            zLocation = zLocation & " " & zLayer
                                        End If
                                    ElseIf zKey = "COMPDATL" Then
                                        ' The refinement name is item two when the record carries
                                        ' it; otherwise GetLGRNameFromWellName takes it from
                                        ' zWell.
                                        If qLGR Then
                                            zLGL = aEDat(1)
                                        Else
                                            zLGL = GetLGRNameFromWellName(zWell)
                                        End If
                                        LGR_Cell(0) = CInt(Val(zD_S))
                                        LGR_Cell(1) = CInt(Val(zD_Layer))
                                        LGR_Cell(2) = CInt(Val(zRow))

                                        ' Fills LGR_To_Global and Parent_Cell from the refined
                                        ' cell; checkNestRefineName then reports which grid holds
                                        ' this refinement.
                                        Call TransLateEclipseLGRLocation(zLGL, LGR_Cell, LGR_To_Global, Parent_Cell)
                                        zLocalLocation = checkNestRefineName(zLGL) 'the local location of the LGR in the global or higher level LGR

                                        ' A refinement inside the global grid gives 'cell /
                                        ' parent'. Otherwise it is translated once more within the
                                        ' enclosing one, giving three triples; LGR_To_Global is
                                        ' both input and output there, so afterwards it holds the
                                        ' second call's result, and that is what the store
                                        ' receives.
                                        If zLocalLocation = "GLOBAL" Then
                                            zLocation = LGR_To_Global(0).ToString & " " & LGR_To_Global(1).ToString & " " & LGR_To_Global(2).ToString & " / " & Parent_Cell(0).ToString & " " & Parent_Cell(1).ToString & " " & Parent_Cell(2).ToString
                                        Else
                                            'cell refers to a cell within another LGR
                                            Call TransLateEclipseLGRLocation(zLocalLocation, LGR_To_Global, LGR_Size, LGR_To_Global)

                                            zLocation = LGR_Size(0).ToString & " " & LGR_Size(1).ToString & " " & LGR_Size(2).ToString & " / " & LGR_To_Global(0).ToString & " " & LGR_To_Global(1).ToString & " " & LGR_To_Global(2).ToString & " / " & Parent_Cell(0).ToString & " " & Parent_Cell(1).ToString & " " & Parent_Cell(2).ToString

                                        End If
                                        If QDPORO_G Then
                                            zLocation = zLocation & " " & zLayer
                                        End If
                                    End If

                                    zTrans = " " & zLocation

                                    ' The row value is the converted WI, the positive KH, or 1.0
                                    ' for *GEOA. For example, a record defaulted except I=3, J=4,
                                    ' K=5 gives ' 3 4 5 1.0   *OPEN', where the empty columns
                                    ' leave extra spaces.
                                    If qWI Then
                                        zTrans = zTrans & " " & aEDat(7 + JTW)
                                    Else
                                        If qKH Then
                                            zTrans = zTrans & " " & zWI
                                        Else
                                            zTrans = zTrans & " 1.0"
                                        End If
                                    End If

                                    zTrans = zTrans & " " & zSatNum

                                    zTrans = zTrans & " " & zComment

                                    zTrans = zTrans & " " & zCol
                                    zRes = zTrans

                                    ' qNewStore picks UpdateNEWPerfList, which also receives the
                                    ' radius and the index 10+JTW value. COMPDATL stores the
                                    ' translated cell in the location slots and the refined I J K
                                    ' at the end. Any other zKey builds the row but stores
                                    ' nothing.
                                    Select Case zKey

                                        Case "COMPDAT"
                                            If qNewStore Then
                                                Call UpdateNEWPerfList(zWell, zD_S, zD_Layer, zRow, aEDat(5 + JTW), aEDat(7 + JTW), aEDat(6 + JTW), aEDat(9 + JTW), zComment, zOptions, zGeometry, zPerf, zRes, zD_Diam, aEDat(10 + JTW), "", zLayer, "", "", "")
                                            Else
                                                Call UpdatePerfList(zWell, zD_S, zD_Layer, zRow, aEDat(5 + JTW), aEDat(7 + JTW), aEDat(6 + JTW), aEDat(9 + JTW), zComment, zOptions, zGeometry, zPerf, zRes, zLayer, "", "", "")
                                            End If

                                        Case "COMPDATL"
                                            If qNewStore Then
                                                Call UpdateNEWPerfList(zWell, LGR_To_Global(0), LGR_To_Global(1), LGR_To_Global(2), aEDat(5 + JTW), aEDat(7 + JTW), aEDat(6 + JTW), aEDat(9 + JTW), zComment, zOptions, zGeometry, zPerf, zRes, zD_Diam, aEDat(10 + JTW), "", zLayer, zD_S, zD_Layer, zRow)
                                            Else
                                                Call UpdatePerfList(zWell, LGR_To_Global(0), LGR_To_Global(1), LGR_To_Global(2), aEDat(5 + JTW), aEDat(7 + JTW), aEDat(6 + JTW), aEDat(9 + JTW), zComment, zOptions, zGeometry, zPerf, zRes, zLayer, zD_S, zD_Layer, zRow)
                                            End If

                                    End Select

                                Next 'next completion
                                ' The next matching well converts the record's own factor again.
                                aEDat(7 + JTW) = zD_kh
                                ' When qgrid is False only the first matching well entry takes
                                ' this record; when it is True every matching entry does.
                                If Not qgrid Then Exit For
                            End If
                        Next

                    End If 'n2 > 0

                    ' Every non-comment line in range is flagged, including lines with no items or
                    ' no matching well.
                    Call FlagLineAsTransLated(iLine, nTrans, qErr)

                End If 'check of comment

            Next
        End If ' iArg1 > 0

        qOK = True

L0:     Exit Sub
' Logs the error with this routine's name; Resume L0 exits with qOK still False.
L1:     Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyCOMPDAT", qErr)
        Resume L0

    End Sub
    ''' <summary>
    ''' Follows the same flow as the COMPDAT routine for a twelve-item WELLCOMP record, with no
    ''' refinement handling. Every row is stored through UpdateNEWPerfList under a fixed header that
    ''' names the optional columns.
    ''' </summary>
    Sub TransLateEclipseKeyWELLCOMP(ByRef qComments As Boolean, ByRef zKey As String, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

        qOK = False
        On Error GoTo L1

        Dim e As Double
        Dim d As Double

        Dim nArgX As Integer
        Dim mArgX As Integer 'max no. args for key word from the dictionary

        Dim iLine As Integer

        Dim qgrid As Boolean
        Dim n2 As Integer
        Dim iArg1 As Integer
        Dim iArgx As Integer
        Dim iFlag As Integer
        Dim iCall As Integer
        Dim iK, iK1, iK2 As Integer
        Dim nHalf As Integer

        Dim nLoop As Integer
        Dim qDir As Boolean
        Dim qSkin As Boolean
        Dim qTurb As Boolean
        Dim qWellExt As Boolean
        Dim qGeom As Boolean
        Dim qWI As Boolean
        Dim qPERF As Boolean
        Dim qErr As Boolean

        Dim dWI As Double
        Dim dWIVal As Double

        Dim zList As String = ""
        Dim zKword As String = ""
        Dim zLine As String = ""

        Dim zWell As String = ""
        Dim zWellRoot As String = ""

        Dim zOptions As String = ""
        Dim zCol As String = ""
        Dim zRow As String = ""
        Dim zLayer As String = ""
        Dim zD_S As String = ""
        Dim zD_Layer As String = ""
        Dim zWI As String = ""
        Dim zD_Open As String = ""
        Dim zD_Diam As String = ""
        Dim zD_F As String = ""
        Dim zD_P As String = ""
        Dim zSkin As String = ""
        Dim zGeometry As String = ""
        Dim zRes As String = ""
        Dim LGR_Cell(2) As Integer
        Dim Parent_Cell(2) As Integer
        Dim LGR_To_Global(2) As Integer
        Dim LGR_Size(2) As Integer

        ' Never assigned here, so it stays 0 and every '+ JTW' index below equals the plain index.
        Dim JTW As Integer

        Dim aEDat(11) As String 'eclipse data
        Dim aDef(11) As String
        Dim aUpDat(11) As String 'defaults

        Dim zData As String = ""
        Dim zTurb As String = ""
        Dim zLocation As String = ""

        Dim zDir As String = ""
        Dim zGroup As String = ""

        Dim zPerfOpts As String = ""

        '*GRID
        zOptions = ""
        zData = ""

        'WELLCOMP
        '1	WELL NAME
        '2	GRID LOCATION I
        '3	GRID LOCATION J
        '4	GRID LOCATION K upper
        '5	GRID LOCATION k lower

        '****************************************************************************************************************
        Call SearchPerfOrderingOption(iPos, qErr)
        '****************************************************************************************************************

        Call getEclipseKeywordLimits(iPos, iArgx, mArgX, iFlag, iArg1, qErr)
        ' SearchPerfOrderingOption runs on the keyword position before its limits are read.
        Call FlagKeywordAsTransLated(iPos, iArgx, nTrans, nTransKey, qErr)

        '********************************************************************************************************************

        If iArg1 > 0 Then
            zKword = "*PERF"
            For iLine = mArgX To iFlag
                zLine = zEclipse_AG(iLine - 1)

                If checkIfCommentLine(zLine) Then
                    Call TransLateCommentsToImex(qComments, iLine + 1, iLine, zImexRun_AG, nImexRun_G, mImexRun_G, nTrans, qErr)
                Else
                    Call processEclipseArgumentLine(zLine, aDef, n2, qErr)
                    'n2 = no. data items on line

                    If n2 > 0 Then

                        'aUpDat holds the defaults appended to the Eclipse record data

                        aUpDat(0) = "*" 'WELL
                        aUpDat(1) = "*"
                        aUpDat(2) = "*"
                        aUpDat(3) = "1"
                        aUpDat(4) = "1"
                        aUpDat(5) = "*"
                        aUpDat(6) = "*"
                        aUpDat(7) = "*"
                        aUpDat(8) = "0.0"
                        aUpDat(9) = "*"
                        aUpDat(10) = "*"
                        aUpDat(11) = "Z" 'direction

                        ' 12 matches the size of the default and record arrays.
                        Call upDateArguments(aDef, n2, aUpDat, 12, aEDat, qErr)

                        'GEOMETRY
                        zWell = aEDat(0)

                        qgrid = WellNameRoot(zWell, zWellRoot, nArgX)

                        For nLoop = 1 To nWellNames_G

                            Call getWellNames(nLoop, qgrid, nArgX, zWell, zList, qErr)

                            If zList = zWellRoot Then

                                'specify default values
                                qDir = False
                                ' Direction is chosen as in COMPDAT; qDir records that one was
                                ' found, so the row can write it as 1, 2 or 3.
                                zOptions = aEDat(11).ToUpper()
                                If InStr(1, zOptions, "X") > 0 Then
                                    zOptions = "*I "
                                    qDir = True
                                ElseIf InStr(1, zOptions, "Y") > 0 Then
                                    zOptions = "*J "
                                    qDir = True
                                ElseIf InStr(1, zOptions, "Z") > 0 Then
                                    zOptions = "*K "
                                    qDir = True
                                Else
                                    zOptions = ""
                                End If

                                Call UpdateLocalWellList(zWell, zWellList_AG, iWellList_AG, nWellList_G)

                                qNewPerf_G = True

                                qWellExt = False
                                zD_Diam = aEDat(6)
                                ' qWellExt marks a supplied diameter, whose radius then fills the
                                ' row column; without one the row writes '-' while *GEOMETRY still
                                ' gets 0.5.
                                If IsNumeric(zD_Diam) Then
                                    d = 0.5 * Val(zD_Diam)
                                    zD_Diam = d.ToString
                                    qWellExt = True
                                Else
                                    zD_Diam = "0.5"
                                End If

                                zD_F = " 0.37 "
                                zD_P = " 1.0 "

                                qGeom = False
                                zD_Open = aEDat(8)
                                ' The comparison is textual: only the exact string '0.0', which is
                                ' also the default, counts as absent, so '0' or '0.00' still set
                                ' qGeom and are written.
                                If zD_Open <> "0.0" Then
                                    qGeom = True
                                End If

                                zWI = aEDat(7)
                                qWI = False
                                If IsNumeric(zWI) Then
                                    If Val(zWI) > 0 Then
                                        qWI = True
                                    End If
                                End If

                                ' Unlike COMPDAT, the *GEOMETRY line is always built, even when a
                                ' WI is given.
                                zData = "*GEOMETRY " & zOptions & zD_Diam
                                zData = zData & zD_F & zD_P & zD_Open
                                zGeometry = zData

                                zD_S = aEDat(1)

                                zD_Layer = aEDat(2)
                                If zD_S = "*" Or Val(zD_S) <= 0 Then
                                    zD_S = vWellData_AG(3, nLoop - 1)
                                End If
                                If zD_Layer = "*" Or Val(zD_Layer) <= 0 Then
                                    zD_Layer = vWellData_AG(4, nLoop - 1)
                                End If

                                ' With the '1' defaults, a record without layers yields layer 1.
                                iK1 = CInt(Val(aEDat(3)))
                                iK2 = CInt(Val(aEDat(4)))

                                zSkin = aEDat(10)
                                qSkin = False
                                ' Only a positive skin is written; zero or negative leaves '-'.
                                If IsNumeric(zSkin) Then
                                    If Val(zSkin) > 0 Then
                                        qSkin = True
                                    End If
                                End If

                                zCol = aEDat(5)
                                ' Index 5 is read as a number here; '*' or a non-positive value
                                ' leaves its column, the one after 1.0, empty.
                                If zCol = "*" Or Val(zCol) <= 0 Then
                                    zCol = ""
                                End If

                                ' qPERF and qTurb are never set True, and zDir, zTurb and zGroup
                                ' stay empty, so those columns always write '-' or nothing.
                                qPERF = False
                                zDir = ""
                                qTurb = False

                                ' Reset for each matching well, because the qPVDO_G branch below
                                ' replaces it inside the layer loop.
                                zPerfOpts = zKword & " *WI *RW *KH *SKIN *TURB *DIR *RE *GEOA" 'normal completion

                                ' The conversion runs once per matching well, before the layer
                                ' loop, so every layer row shares the converted value.
                                If qWI Then
                                    'convert the WI value to internal imex units
                                    e = CDbl(zWI)
                                    dWI = CDbl(zD_P)

                                    Call setWIValue(e, dWI, zUnits_G, dWIVal, qErr)

                                    aEDat(7) = MatFormat(dWIVal)
                                End If

                                For iK = iK1 To iK2
                                    If QDPORO_G Then
                                        ' Layers are split as in COMPDAT, but the MT/FR tag is set
                                        ' and appended only with QDPERM_G; with QDPORO_G alone,
                                        ' NDIVIZ_G = 10 and K = 7, the row gives layer 2 with no
                                        ' tag.
                                        nHalf = NDIVIZ_G \ 2
                                        iCall = iK
                                        If iCall > nHalf Then
                                            iCall = iCall - nHalf
                                            If QDPERM_G Then
                                                zLayer = "FR"
                                            End If
                                        Else
                                            If QDPERM_G Then
                                                zLayer = "MT"
                                            End If
                                        End If
                                    Else
                                        iCall = iK
                                    End If

                                    zRow = iCall.ToString

                                    zLocation = zD_S & " " & zD_Layer & " " & zRow
                                    If QDPERM_G Then
                                        zLocation = zLocation & " " & zLayer
                                    End If

                                    zData = " " & zLocation

                                    ' Columns follow the location in this order: WI, radius, skin,
                                    ' index 8 value, the zDir slot, direction number, turbulence,
                                    ' 1.0, index 5 value and group, with '-' marking each absent
                                    ' value.
                                    If qWI Then
                                        zData = zData & " " & aEDat(7 + JTW)
                                    Else
                                        zData = zData & " -"
                                    End If

                                    If qWellExt Then
                                        zData = zData & " " & zD_Diam
                                    Else
                                        zData = zData & " -"
                                    End If

                                    If qSkin Then
                                        zData = zData & " " & zSkin
                                    Else
                                        zData = zData & " -"
                                    End If

                                    If qGeom Then
                                        zData = zData & " " & zD_Open
                                    Else
                                        zData = zData & " -"
                                    End If

                                    ' With qPVDO_G the zDir slot is not written at all, and the
                                    ' header drops *TURB.
                                    If qPVDO_G Then
                                        zPerfOpts = zKword & " *WI *RW *KH *SKIN *DIR *RE *GEOA"
                                    Else
                                        If qPERF Then
                                            zData = zData & " " & zDir
                                        Else
                                            zData = zData & " -"
                                        End If
                                    End If

                                    ' *I, *J and *K become 1, 2 and 3, so the default Z gives 3.
                                    If qDir Then
                                        If zOptions = "*I " Then
                                            zData = zData & " 1"
                                        ElseIf zOptions = "*J " Then
                                            zData = zData & " 2"
                                        ElseIf zOptions = "*K " Then
                                            zData = zData & " 3"
                                        End If
                                    Else
                                        zData = zData & " -"
                                    End If

                                    If qTurb Then
                                        zData = zData & " " & zTurb
                                    Else
                                        zData = zData & " -"
                                    End If

                                    zData = zData & " 1.0"

                                    zData = zData & " " & zCol
                                    zData = zData & " " & zGroup
                                    zRes = zData

                                    ' All WELLCOMP rows go to the new store, with zDir passed in
                                    ' the slot where COMPDAT passes zComment.
                                    Call UpdateNEWPerfList(zWell, zD_S, zD_Layer, zRow, aEDat(5 + JTW), aEDat(7 + JTW), aEDat(6 + JTW), aEDat(9 + JTW), zDir, zOptions, zGeometry, zPerfOpts, zRes, zD_Diam, zD_Open, zTurb, zLayer, "", "", "")

                                Next

                                ' The next matching well converts the record's own WI again.
                                aEDat(7) = zWI
                                ' As in COMPDAT, a False qgrid limits the record to the first
                                ' matching well.
                                If Not qgrid Then Exit For

                            End If

                        Next

                    End If 'n2 > 0

                    Call FlagLineAsTransLated(iLine, nTrans, qErr)

                End If 'check of comment

            Next
        End If ' iArg1 > 0

        qOK = True

L0:     Exit Sub
' Logs the error with this routine's name; qOK stays False.
L1:     Call DataImporterDebug("DEBUG", ErrorToString() & " in ECLipse2ImexSCHEDULE - TransLateEclipseKeyWELLCOMP", qErr)
        Resume L0

    End Sub
End Module
