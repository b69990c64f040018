' Translates PVT-related Eclipse keyword data and threshold-pressure keywords into IMEX output
' through the shared helpers TransLateEclipseTable, TransLateToken and TransLateTokenToImex. The
' two table routines loop over PVT regions, or API groups, and write each selected table family
' under a label made from a prefix and the region number. Per-row tables are tied to a region or
' density position through column 6 of their index arrays. The threshold routines get the
' keyword's line range, flag the keyword and each consumed data line as translated, and write one
' IMEX header before the converted rows. Every routine sets qOK True only on reaching its end; a
' runtime error jumps to a handler that logs it and exits with qOK still False.
Partial Module ECLipse2Imex
	''' <summary>
	''' Writes tables in a fixed order: one base table per region, then COT, BOT, VOT, BGUST and
	''' VGUST rows grouped by region, PVTW once, then PVTSEAWAT per region. Only the first true flag
	''' among qPVTVO, qPVTG and qPVT picks the base table, while each later family has its own
	''' independent flag.
	''' </summary>
	Public Sub TransLatePVTTABLES(ByRef qComments As Boolean,
								  ByRef qPVTVO As Boolean, ByRef iPVTVO(,) As Integer,
								  ByRef qPVTG As Boolean, ByRef iPVTG(,) As Integer,
								  ByRef qPVT As Boolean, ByRef iPVT(,) As Integer,
								  ByRef qCOT As Boolean, ByRef iCOT(,) As Integer,
								  ByRef qBOT As Boolean, ByRef iBOT(,) As Integer,
								  ByRef qVOT As Boolean, ByRef iVOT(,) As Integer,
								  ByRef qBGUST As Boolean, ByRef iBGUST(,) As Integer,
								  ByRef qVGUST As Boolean, ByRef iVGUST(,) As Integer,
								  ByRef qPVTW As Boolean, ByRef iPVTW As Integer,
								  ByRef qPVTWSALT As Boolean, ByRef iPVTWSALT(,) As Integer,
								  ByRef zTables() As String,
								  ByRef nTrans As Integer,
								  ByRef nTransKey As Integer,
								  ByRef qOK As Boolean)

		Dim qFound As Boolean = False

		qOK = False

		' Tables written before an error stay in the output, and the rest are skipped.
		On Error GoTo L1

		Dim nz As Integer, Idgas As Integer, Id As Integer, Idtable As Integer
		Dim nn As Integer, no As Integer, nt As Integer

		Dim Id_S As String = ""
		Dim zPVT As String = ""

		' With a region count of zero, every per-region loop is skipped, but PVTW is still
		' written.
		no = NTPVT_G
		Idgas = 1

		For nz = 1 To no
			Id_S = nz.ToString()
			Idtable = nz

			If (qPVTVO) Then
				Id = 0
				zPVT = "PVTVO BG " + Id_S
				' When QGCOND_G is set, the label becomes PVTCOND, but the data still comes from
				' iPVTVO.
				If (QGCOND_G) Then
					zPVT = "PVTCOND BG " + Id_S
				End If
				TransLateEclipseTable(qComments, zPVT, Idtable, Idgas, Id, True, iPVTVO, zTables, True, nTrans, qFound)
			ElseIf (qPVTG) Then
				Id = 0
				zPVT = "PVTG BG " + Id_S
				TransLateEclipseTable(qComments, zPVT, Idtable, Idgas, Id, True, iPVTG, zTables, True, nTrans, qFound)
			ElseIf (qPVT) Then
				' qPVZG_G only changes the label between ZG and BG; both branches pass iPVT.
				If (qPVZG_G) Then
					Id = 0
					zPVT = "PVT ZG " + Id_S
					TransLateEclipseTable(qComments, zPVT, Idtable, Idgas, Id, True, iPVT, zTables, True, nTrans, qFound)
				Else
					Id = 0
					zPVT = "PVT BG " + Id_S
					TransLateEclipseTable(qComments, zPVT, Idtable, Idgas, Id, True, iPVT, zTables, True, nTrans, qFound)
				End If

			End If
		Next nz

		If (qCOT) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				' Column 6 of iCOT holds each row's region, so a full scan per region writes the
				' rows grouped by ascending region. For example, rows with regions 2, 1, 2 come
				' out as row 2, then rows 1 and 3. The row index nn, not the region, is passed as
				' the table index. Rows whose region is outside 1 to no are never written.
				For nn = 1 To nCOT_G
					nt = iCOT(6, nn - 1)
					If (nt = Idtable) Then
						Id = 0
						Id_S = nz.ToString()
						zPVT = "COT " + Id_S
						TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iCOT, zTables, True, nTrans, qFound)
					End If
				Next nn
			Next nz
		End If
		' BOT, VOT, BGUST and VGUST use the same region-grouped row scan as COT, each with its own
		' array and row count.
		If (qBOT) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				For nn = 1 To nBOT_G
					nt = iBOT(6, nn - 1)
					If (nt = Idtable) Then
						Id = 0
						Id_S = nz.ToString()
						zPVT = "BOT " + Id_S
						TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iBOT, zTables, True, nTrans, qFound)
					End If
				Next nn
			Next nz
		End If

		If (qVOT) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				For nn = 1 To nVOT_G
					nt = iVOT(6, nn - 1)
					If (nt = Idtable) Then
						Id = 0
						Id_S = nz.ToString()
						zPVT = "VOT " + Id_S
						TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iVOT, zTables, True, nTrans, qFound)
					End If
				Next nn
			Next nz
		End If

		If (qBGUST) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				For nn = 1 To nBGUST_G
					nt = iBGUST(6, nn - 1)
					If (nt = Idtable) Then
						Id = 0
						Id_S = nz.ToString()
						zPVT = "BGUST " + Id_S
						TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iBGUST, zTables, True, nTrans, qFound)
					End If
				Next nn
			Next nz
		End If
		If (qVGUST) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				For nn = 1 To nVGUST_G
					nt = iVGUST(6, nn - 1)
					If (nt = Idtable) Then
						Id = 0
						Id_S = nz.ToString()
						zPVT = "VGUST " + Id_S
						TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iVGUST, zTables, True, nTrans, qFound)
					End If
				Next nn
			Next nz
		End If
		' PVTW is a single keyword at position iPVTW, not a per-region table, so nTransKey is
		' passed only here.
		If (qPVTW) Then
			TransLateEclipseKeyPVTW(qComments, iPVTW, nTrans, nTransKey, qFound)
		End If

		' One PVTSEAWAT table per region, indexed by the region number.
		If (qPVTWSALT) Then
			For nz = 1 To no
				Id_S = nz.ToString()
				Idtable = nz
				Id = 0
				zPVT = "PVTSEAWAT " + Id_S
				TransLateEclipseTable(qComments, zPVT, Idtable, Idgas, Id, True, iPVTWSALT, zTables, True, nTrans, qFound)
			Next nz
		End If

		qOK = True

L0:
		Exit Sub
L1:
		' Resume L0 clears the error state and leaves through Exit Sub, so qOK stays False.
		DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLatePVTTABLES", qFound)
		Resume L0
	End Sub

	''' <summary>
	''' API-tracking variant of the table writer. For each region or group, it writes the gas table,
	''' the oil tables over the group's density range, the BOT and VOT rows, and the water data,
	''' then trailing API tokens. It writes gas, oil and salt-water tables to separate buffers. Here
	''' PVTW is written once before the loop.
	''' </summary>
	Public Sub TransLateAPITABLES(ByRef qComments As Boolean,
								  ByRef iPVT(,) As Integer, ByRef iPVT_G(,) As Integer,
								  ByRef qPVTW As Boolean, ByRef iPVTW As Integer,
								  ByRef qPVTWSALT As Boolean, ByRef iPVTWSALT(,) As Integer,
								  ByRef zTables() As String,
								  ByRef zPVOTables() As String,
								  ByRef qBOT As Boolean, ByRef iBOT(,) As Integer,
								  ByRef qVOT As Boolean, ByRef iVOT(,) As Integer,
								  ByRef zPVGTables() As String,
								  ByRef zPVTWSALTTables() As String,
								  ByRef nTrans As Integer,
								  ByRef nTransKey As Integer,
								  ByRef qOK As Boolean)

		Dim nL1 As Integer = 0
		Dim nL2 As Integer = 0
		Dim qFound As Boolean

		qOK = False

		On Error GoTo L1

		Dim nz As Integer, Idgas As Integer, Id As Integer
		Dim nn As Integer, no As Integer, nt As Integer
		Dim nKCOR As Integer, nk As Integer, npos As Integer
		Dim Id_S As String = ""
		Dim zPVT As String = ""

		Dim nRow As Integer = 0
		Dim nRowCount As Integer = 0

		Idgas = 1

		' A single API group loops over all NTPVT_G regions, but every region reads group 1's
		' density pointers. Otherwise each group is its own iteration.
		If nAPIGROUP = 1 Then
			no = NTPVT_G
		Else
			no = nAPIGROUP
		End If

		If qPVTW Then
			TransLateEclipseKeyPVTW(qComments, iPVTW, nTrans, nTransKey, qFound)
		End If

		For nz = 1 To no
			If qPVDG_G Then
				Id = 0
				Id_S = nz.ToString()
				zPVT = "PVTAPI BG " + Id_S
				TransLateEclipseTable(qComments, zPVT, nz, Idgas, Id, True, iPVT_G, zPVGTables, True, nTrans, qFound)
			End If

			If nAPIGROUP = 1 Then
				nKCOR = nAPIGROUP
			Else
				nKCOR = nz
			End If

			' Walks density positions downward from DensityPointer(1) to DensityPointer(0). For
			' example, 5 and 3 visit 5, 4 and 3. If the upper pointer is below the lower one,
			' nothing is written.
			For nk = DensityPointer(1, nKCOR - 1) To DensityPointer(0, nKCOR - 1) Step -1
				npos = nk

				If (qPVCO_G Or qPVTO_G) Then
					Id = 0
					zPVT = "APIGRAD " + zAPIOIL(nk - 1).ToString()
					TransLateEclipseTable(qComments, zPVT, npos, Idgas, Id, True, iPVT, zPVOTables, True, nTrans, qFound)
				End If

			Next nk

			' The row counters restart for each region, so BOTAPI and VOTAPI labels number from 1
			' in walk order. For example, positions 5, 4 and 3 become rows 1, 2 and 3.
			nRow = 0
			nRowCount = 0

			If (qBOT) Then
				For nk = DensityPointer(1, nKCOR - 1) To DensityPointer(0, nKCOR - 1) Step -1
					nRow += 1
					npos = nk
					For nn = 1 To nBOT_G
						nt = iBOT(6, nn - 1)
						' Here column 6 of iBOT is matched against the density position, not the
						' region number.
						If (nt = npos) Then
							Id = 0
							zPVT = "BOTAPI " + nz.ToString() + " " + nRow.ToString()
							TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iBOT, zPVOTables, True, nTrans, qFound)
						End If
					Next nn
				Next nk
			End If

			If (qVOT) Then
				For nk = DensityPointer(1, nKCOR - 1) To DensityPointer(0, nKCOR - 1) Step -1
					nRowCount += 1
					npos = nk
					For nn = 1 To nVOT_G
						nt = iVOT(6, nn - 1)
						If (nt = npos) Then
							Id = 0
							zPVT = "VOTAPI " + nz.ToString() + " " + nRowCount.ToString()
							TransLateEclipseTable(qComments, zPVT, nn, Idgas, Id, True, iVOT, zPVOTables, True, nTrans, qFound)
						End If
					Next nn
				Next nk
			End If

			' The global qPVTW_G, not the qPVTW argument, controls whether the five per-region
			' water values are written as raw tokens.
			If qPVTW_G Then
				nk = nz
				TransLateToken(0, 0, 0, zAPIREFPW(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
				TransLateToken(0, 0, 0, zAPIBWI(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
				TransLateToken(0, 0, 0, zAPICW(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
				TransLateToken(0, 0, 0, zAPIVWI(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
				TransLateToken(0, 0, 0, zAPICVW(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
			End If

			If (qPVTWSALT) Then
				Id_S = nz.ToString()
				npos = nz
				Id = 0
				zPVT = "PVTSEAWAT " + Id_S
				TransLateEclipseTable(qComments, zPVT, npos, Idgas, Id, True, iPVTWSALT, zPVTWSALTTables, True, nTrans, qFound)
			End If

			nk = nz

			' zAPIWATER and zAPIGAS are written for every region whatever the flags; the reference
			' pressure and concentration are written only for salt-water data.
			TransLateToken(0, 0, 0, zAPIWATER(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
			If qPVTWSALT Then
				TransLateToken(0, 0, 0, zRefPressue(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
				TransLateToken(0, 0, 0, zRefConcentration(nk - 1), "", 0, "", 3, nL1, nL2, qFound)
			End If
			TransLateToken(0, 0, 0, zAPIGAS(nk - 1), "", 0, "", 3, nL1, nL2, qFound)

		Next nz

		qOK = True

L0:
		Exit Sub
L1:
		DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateAPITABLES", qFound)
		Resume L0

	End Sub
	''' <summary>
	''' Writes the *PTHRESH-IREGN header unconditionally, even when the keyword has no data rows.
	''' Then, for each non-empty line in the keyword's range, it writes the two region fields plus
	''' the pressure converted to the target units.
	''' </summary>
	Public Sub TransLateEclipseKeyTHPRES(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

		Dim no As Integer, np As Integer, nt As Integer
		Dim ncount As Integer
		Dim nl1 As Integer, nl2 As Integer, nrowcount As Integer
		Dim qFound As Boolean

		qOK = False

		On Error GoTo L1

		Dim ni As Integer
		Dim eclstring As String = ""
		Dim wrkstring As String = ""
		Dim strarray(2) As String
		Dim eclarray(2) As String
		Dim imexarray(2) As String
		Dim value As Double
		Dim zval As String
		Dim key50NAME As String
		Dim key50VALUE As String

		' The range values are 1-based line numbers into zEclipse_AG, hence the ni - 1 index
		' below.
		getEclipseKeywordLimits(iPos, np, nt, no, nrowcount, qFound)

		FlagKeywordAsTransLated(iPos, np, nTrans, nTransKey, qFound)

		key50NAME = "*PTHRESH-IREGN"
		key50VALUE = ""
		TransLateTokenToImex(0, 0, 0, key50NAME, key50VALUE, 0, wrkstring, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qFound)

		'Now the actual values line by line
		If (nrowcount > 0) Then
			For ni = nt To no
				eclstring = zEclipse_AG(ni - 1)
				If (Not String.IsNullOrEmpty(eclstring)) Then
					' Comment lines are handed to TransLateCommentsToImex and are not parsed as
					' data.
					If (checkIfCommentLine(eclstring)) Then
						TransLateCommentsToImex(qComments, ni + 1, ni, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, qFound)
						Continue For
					End If
					getEclipseData.processEclipseArgumentLine(eclstring, eclarray, ncount, qFound)
					If (ncount > 0) Then
						key50NAME = eclarray(0)
						key50VALUE = eclarray(1)

						' The third field is an optional pressure. A missing field or "*" leaves
						' zval empty, so the written line ends after the second field and a space.
						If (ncount > 2) Then
							If (eclarray(2) <> "*") Then
								' A non-numeric pressure makes CDbl raise an error, which ends the
								' loop through the handler and leaves the later lines
								' untranslated.
								value = CDbl(eclarray(2))
								value = convertValue("PRES", "", zUnits_G, value)
								zval = value.ToString()
							Else
								zval = ""
							End If
						Else
							zval = ""
						End If

						' For example, "1 2 150" becomes "1 2 " followed by 150 converted from the
						' units named in zUnits_G.
						wrkstring = eclarray(0) + " " + eclarray(1) + " " + zval

						TransLateToken(0, 0, 0, wrkstring, "", 0, "", 4, nl1, nl2, qFound)

						' Only lines that produced output are flagged; blank lines and lines with
						' no parsed fields are left unflagged.
						FlagLineAsTransLated(ni, nTrans, qFound)
					End If
				End If
			Next ni

		End If

		qOK = True

L0:
		Exit Sub
L1:
		' Resume L0 exits with qOK still False.
		DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyTHPRES", qFound)
		Resume L0

	End Sub
	''' <summary>
	''' Unlike THPRES, the *PTHRESH-FAULT header is written lazily before the first data row, so a
	''' keyword with no usable rows produces no header. Each row is a quoted fault name with an
	''' optional converted pressure.
	''' </summary>
	Public Sub TransLateEclipseKeyTHPRESFT(ByRef qComments As Boolean, ByRef iPos As Integer, ByRef nTrans As Integer, ByRef nTransKey As Integer, ByRef qOK As Boolean)

		Dim np As Integer, nt As Integer
		Dim no As Integer, nc As Integer, nr As Integer
		Dim ncount As Integer, nd As Integer
		Dim qFound As Boolean

		qOK = False

		On Error GoTo L1

		Dim ni As Integer
		Dim value As Double
		Dim wrk As String
		Dim eclstr As String = ""
		Dim wrkstr As String
		Dim zval2 As String = ""
		Dim zval As String = ""
		Dim zarray(1) As String
		Dim qFirst As Boolean
		Dim key50NAME As String
		Dim key50VALUE As String = ""

		getEclipseKeywordLimits(iPos, np, nt, no, nr, qFound)

		FlagKeywordAsTransLated(iPos, np, nTrans, nTransKey, qFound)

		qFirst = True
		If (nr > 0) Then
			For ni = nt To no
				eclstr = zEclipse_AG(ni - 1)
				If (Not String.IsNullOrEmpty(eclstr)) Then
					If (checkIfCommentLine(eclstr)) Then
						TransLateCommentsToImex(qComments, ni + 1, ni, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, qFound)
						Continue For
					End If
					getEclipseData.processEclipseArgumentLine(eclstr, zarray, ncount, qFound)
					If (ncount > 0) Then
						wrk = zarray(0)

						If (ncount > 1) AndAlso (zarray(1) <> "*") Then
							' The threshold pressure is converted into the target unit system. A
							' missing or "*" value leaves zval2 empty, so only the fault name is written.
							value = CDbl(zarray(1))
							value = convertValue("PRES", "", zUnits_G, value)
							zval2 = value.ToString()
						Else
							zval2 = ""
						End If
						' qFirst makes sure the header is written once, just ahead of the first
						' translated row.
						If qFirst Then
							key50NAME = "*PTHRESH-FAULT"
							key50VALUE = ""
							TransLateTokenToImex(0, 0, 0, key50NAME, key50VALUE, 0, zval, zImexRockFLuidKeys_AG, nImexRockFluidKeys_G, mImexRockFluidKeys_G, zImexRockFluid_AG, nImexRockFluid_G, mImexRockFluid_G, nTrans, nTransKey, qFound)
							qFirst = False
						End If
						' For example, fault F1 with 200 gives "'F1' " followed by the converted
						' 200; with no value, the line ends after the quote and a space.
						wrkstr = "'" + zarray(0) + "' " + zval2

						TransLateToken(0, 0, 0, wrkstr, "", 0, "", 4, nc, nd, qFound)

						FlagLineAsTransLated(ni, nTrans, qFound)
					End If
				End If
			Next ni

		End If

		qOK = True

L0:
		Exit Sub
L1:
		' Resume L0 exits with qOK still False.
		DataImporterDebug("DEBUG", ErrorToString() + " in ECLipse2Imex - TransLateEclipseKeyTHPRESFT", qFound)
		Resume L0

	End Sub

End Module
