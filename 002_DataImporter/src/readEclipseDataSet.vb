Module readEclipseDataSet
#Region "Parsing Eclipse Keywords"
	Private Sub parseSPECGRID(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the SPECGRID keyword - store this data
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart As Integer, qFound, qLine As Boolean
		Dim nx, ny, nz As Integer
		Dim zLine As String = ""
		Dim zargs(0), zGrid As String

		qOK = False
		On Error GoTo pssError

		zGrid = ""
		ReDim zargs(0)

		'   Get Eclipse Element
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					'   Check that all arguments are present
					If nArgs >= 3 Then
						nx = CInt(zargs(0))           'Number of cells in grid
						ny = CInt(zargs(1))
						nz = CInt(zargs(2))

						' When DIMENS or an earlier SPECGRID has already set the grid, SPECGRID
						' leaves it as it is.
						If qDIMENS_G Then                        'Grid already defined
							If nx <> NDIVIX_G Then
							End If
							If ny <> NDIVIY_G Then
							End If
							If nz <> NDIVIZ_G Then
							End If
						Else
							' A fifth value of 'T' selects a radial grid. Anything else, or no
							' fifth value, gives a Cartesian grid.
							If nArgs > 4 Then
								zGrid = zargs(4)
								If zGrid.ToUpper = "T" Then
									zGrid = "RADIAL"
								Else
									zGrid = "CARTESIAN"
								End If
							Else
								zGrid = "CARTESIAN"
							End If
							zGrid_G = "GLOBAL"
							setGridDimensions(zGrid_G, zGrid, nx, ny, nz, qFound)        'Initialise the Grid properties

							iStart = 1
							iLoc = 1
							iLen = 1
							setBoxLimits(iStart, nx, iLoc, ny, iLen, nz, qFound)
							qDIMENS_G = True
							NDIVIX_G = nx
							NDIVIY_G = ny
							NDIVIZ_G = nz
						End If

					End If
				End If
			Next i
		End If

		qOK = True
pssExit:
		Exit Sub
pssError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseSPECGRID", qFound)
		Resume pssExit
	End Sub

	Public Sub readKeyWordArguments(ByRef tFILETYPE As FILETYPE, ByRef zArgs() As String, ByRef nArgs As Integer, ByRef qOK As Boolean)
		'+
		' Purpose - reads keywords arguments until the terminator for the argument list (/)
		'-
		Dim iLine, iSect, iKey, iLoc As Integer
		Dim qLine, qFound, qRead As Boolean
		Dim zLine, zKey As String
		Dim iSlash, iMax As Integer

		qOK = False
		On Error GoTo rdkError

		zLine = ""
		zKey = ""
		qRead = True

		' zArgs grows in steps of 10 when full, so any starting size works; for example, 10 slots
		' become 20 on the 11th line.
		iMax = UBound(zArgs) + 1     'Preset max number of arguments
		nArgs = 0

		While qRead
			Pause(tFILETYPE)
			'  Extract a Eclipse line of unspecified length
			zLine = Line_Input(tFILETYPE, qLine)
			zLine = processLine(zLine)
			' Process the Eclipse line
			If Not checkIfCommentLine(zLine) Then
				iSlash = InStr(1, zLine, "/")
				If (iSlash > 0) Then zLine = processSlashes(zLine)
				zKey = ExtractKeyword(zLine)

				' The terminator line is still stored below before the loop ends.
				If zKey = "/" Then
					qRead = False                    'Need to check if this is the terminator
				ElseIf (zKey.Substring(0, 1) Like "[A-Za-z]" And InStr(1, zLine, "/") = 0) Then        'This is the start of a new key (if the line is not a comment)
					' checkIfKeyWord may change IsSect_G. The section is saved and restored so
					' that this look-ahead does not move the current section.
					iLine = IsSect_G
					checkIfKeyWord(zKey, iSect, iKey, iLoc, IsSect_G, qFound)
					IsSect_G = iLine
					' A real keyword ends the argument list. Its line is passed to Release and is
					' not stored in zArgs.
					If iSect <> 0 Then
						qRead = False
						Release(tFILETYPE)
						GoTo rdkNext
					End If

					nArgs += 1
				End If
				nArgs += 1
			Else
				' Comment lines are stored as arguments too, so nArgs counts lines, not values.
				nArgs += 1
			End If

			'   Check if we need to increase the size of the string array
			If nArgs > iMax Then
				iMax += 10        'Increment by 10
				ReDim Preserve zArgs(iMax - 1)
			End If
			zArgs(nArgs - 1) = zLine
rdkNext:
			If Not ReadStatus(tFILETYPE) Or Not qRead Then
				qRead = False                    'EOF reached or terminator
			End If
		End While

		qOK = True
rdkExit:
		Exit Sub
rdkError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - readKeyWordArguments", qFound)
		Resume rdkExit
	End Sub

	Public Function processSlashes(ByVal zKey As String) As String
		'+
		' Purpose - Processes the possible inclusion of forward Slashes (/) within an Eclipse line
		' 			if a slash is detected but is not preceded by the eclipse key then return only the key
		'			This will then be processed in <addEclipseKeyWord> - see also <checkIfKeywordOpen>
		'-
		Dim iLoc, iLen, i As Integer
		Dim qFound As Boolean
		Dim zLine As String

		On Error GoTo pssError

		zLine = zKey.Trim             'remove leading/trailing blanks
		If String.IsNullOrEmpty(zKey) Then
			iLen = 0
		Else
			iLen = zKey.Length         'Length of string
		End If

		iLoc = InStr(1, zKey, "/")    'Position in string
		' A line with no slash, or whose first slash is its last character, is returned as passed
		' and untrimmed.
		If iLoc = 0 Then
			processSlashes = zKey
		ElseIf iLoc = iLen Then
			processSlashes = zKey
		Else
			' When a quote is present, the line is cut at the last slash only if that slash comes
			' after the last quote; otherwise the trimmed line is returned whole.
			i = InStr(1, zLine, "'")    'Check if the string has been passed as a literal
			If i > 0 Then                 'Alphanumeric string
				i = getLastPosition(zLine, "'")         'Get position of last Quote
				iLoc = getLastPosition(zLine, "/")    'Get the position of the last forward slash
				If i < iLoc Then                        'if the last quote happens before the last slash then it is an alphanumeric string
					processSlashes = zLine.Substring(0, iLoc)
				Else
					processSlashes = zLine
				End If
			Else
				' The line is cut right after the first slash, so '1 2 / 3' becomes '1 2 /'.
				processSlashes = zLine.Substring(0, iLoc)
			End If
		End If
pssExit:
		Exit Function
pssError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - processSlashes", qFound)
		Resume pssExit
	End Function

	Public Sub addEclipseLine(ByRef zStr As String, ByRef qOK As Boolean)
		'+
		' Purpose - Add an Eclipse Data Line to the global Array - updates the keyword arguments if in an open keyword
		'-
		Dim iLoc, jloc As Integer
		Dim qFound As Boolean

		qOK = False
		On Error GoTo adlError

		If qEclipseSection_G Then		'Only assign if we are in a recognised ECLIPSE data set (RUNSPEC, GRID, etc.)
			Number_Lines_G += 1
			'   Allocate more memory if needed
			If Number_Lines_G > nEclipse_G Then
				checkLoadStringArray(zEclipse_AG, Number_Lines_G, 10000, nEclipse_G, qFound)
				If Not qFound Then Exit Sub
			End If

			'   Assign current line to Eclipse String array
			zEclipse_AG(Number_Lines_G - 1) = zStr

			' Every stored line after the first keyword counts as an argument line of the latest
			' keyword, comments and blank lines included.
			If Number_KeyWords_G > 0 Then nKeyArgs_G += 1
			'Check that we haven't got a forward slash in the first position of the line or the line is actually empty
			If Not String.IsNullOrEmpty(zStr.Trim()) Then
				' A slash in the first column always closes an open keyword.
				If zStr.Substring(0, 1) = "/" Then
					qKeyOpen_G = False
					qRightTerminate_G = False
				End If
			End If

			'Sometimes it is possible to have multiple keywords on the same line
			If qRightTerminate_G Then
				If Not String.IsNullOrEmpty(zStr.Trim) Then
					iLoc = InStr(1, zStr, "/")
					If iLoc > 0 Then
						jloc = iLoc + 1
						' The marker checked last wins, in the order --, ==, **, so jloc is not
						' necessarily the first marker. With no marker the slash always counts,
						' since jloc starts one past it.
						If InStr(1, zStr, "--") <> 0 Then jloc = InStr(1, zStr, "--")
						If InStr(1, zStr, "==") <> 0 Then jloc = InStr(1, zStr, "==")
						If InStr(1, zStr, "**") <> 0 Then jloc = InStr(1, zStr, "**")
						' For example, in 'ALL / -- note' the slash is at 5 and the marker at 7,
						' so the keyword closes.
						If iLoc < jloc Then                'If the slash shows up before the comment, date or break
							qKeyOpen_G = False
							qRightTerminate_G = False
						End If
					End If
				End If
			End If

		Else         'Will only store data unavoidably out of Eclipse Sections (e.g. Comments)
			' Outside a stored section nothing is kept, but a leading slash still closes an open
			' keyword so the next section starts clean.
			If Not String.IsNullOrEmpty(zStr.Trim()) Then
				If zStr.Substring(0, 1) = "/" Then qKeyOpen_G = False
			End If

		End If
		qOK = True
adlExit:
		Exit Sub
adlError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - addEclipseLine", qFound)
		Resume adlExit
	End Sub

	Public Sub LoadEclipseData(ByVal zRootPath As String, ByVal zBase As String, ByRef qOK As Boolean)
		'+
		' Purpose - loads the Eclipse Data Set and recordings into the global Eclipse Data structures
		' 			the zRootPath forms the base and must be specified
		' 			this is used to access the WELL information file; production data directory
		'-
		Dim iLine, iLoc, jLoc, j, iSect, iKey, nArgs As Integer
		Dim qFound, qRead, qLine, qSkip, qBreak As Boolean
		Dim zBuf, zKeyWord, zIncFile, zFile, zTitle, zKeyName As String
		Dim tFILETYPE As FILETYPE
		Dim zArgs(9) As String
		Dim iCnt, iCharCnt As Integer

		qOK = False
		On Error GoTo lakError

		zBuf = ""
		zKeyWord = ""
		zIncFile = ""
		zFile = ""
		zTitle = ""
		zKeyName = ""
		tFILETYPE = Nothing        'Clear stucture
		ReDim zArgs(9)          'Base preset to 10 Arguments

		' With an empty root path, zBase is used as given; include names are passed through with
		' the same root.
		If Not String.IsNullOrEmpty(zRootPath) Then                'Setup the file Name root + dataset
			zFile = zRootPath & "\" & zBase
		Else
			zFile = zBase
		End If

		OpenBinaryFileForInput(zFile, tFILETYPE, qFound)            'Try and open the file
		' A missing file is reported (by message box unless silent) and qSuccessful is cleared;
		' qOK stays False.
		If Not qFound Then            'try opening a well include file
			qSuccessful = False             'Something went wrong
			zTitle = "Include file " & Environment.NewLine & zFile & Environment.NewLine & "has not been found. Press OK to continue processing."
			If Not qSilent_G Then MsgBox(zTitle)
			DataImporterDebug("DEBUG", "Include file " & zFile & " has not been found.", qFound)
			GoTo finishedLoad
		End If

		If Not qSilent_G Then
		End If
		qRead = True                    'Reading data from file
		qSkip = False
		iCnt = 0
		iCharCnt = 0
		While qRead
			' zKey is the first Eclipse Keyword on each line (i.e. SWFN, TITLE)
			zBuf = Line_Input(tFILETYPE, qLine)     'get the next record (or initial as appropriate)
			' The flag is tested after a line has been read, so that line is dropped. The flag is
			' cleared so that a parent file keeps reading.
			If QEGRID_AG Then     'Special case to force exit of Eclipse Data when GRID extracted
				QEGRID_AG = False
				qRead = False
			Else
				If Not qSilent_G Then
					iCnt += 1
					If Not String.IsNullOrEmpty(zBuf) Then iCharCnt += zBuf.Length
					iLine = iCnt Mod 100
					If iLine = 0 Then
						UpdatePercentBar(tFILETYPE.iPos, tFILETYPE.FileLength, True, frmECL, "")
						iCharCnt = 0
					End If
				End If

				zBuf = processLine(zBuf)
				'   Will skip the processing of data if it is between the keywords SKIP / ENDSKIP
				If zBuf = "SKIP" Then
					qSkip = True
				ElseIf zBuf = "ENDSKIP" Then
					qSkip = False
				End If
				If qSkip Then
					zBuf = "--" & zBuf
				End If

				'   if zBuf is empty or a comment then just add the eclipse line to the global variable
				If String.IsNullOrEmpty(zBuf) Then                       'Emptyline
					addEclipseLine(zBuf, qFound)
				Else
					If checkIfCommentLine(zBuf) Then                    'commentline
						addEclipseLine(zBuf, qFound)
					Else
						iLoc = InStr(1, zBuf, "/")     'This is used to strip out the comments from the Eclipse line
						If iLoc > 0 And iLoc < jLoc Then updateEclipseLine(zBuf, iLoc, jLoc, qFound)
						qBreak = False                  'qBreak indicates that this is the last line of the keyword
						' processLine keeps a trailing '-- BREAK'. It is cut here and passed on as
						' qBreak so the keyword table records that the keyword ends on this line.
						If Right(zBuf, 8) = "-- BREAK" Then
							zBuf = Microsoft.VisualBasic.Left(zBuf, Len(zBuf) - 8)
							qBreak = True
						End If
						zKeyWord = ExtractKeyword(zBuf)
						If zKeyWord = "MULTIPLY" Then zKeyWord = "MULTIPLY"
						If zKeyWord = "INCLUDE" Or zKeyWord = "GDFILE" Then     'This covers most possible includes
							' The INCLUDE arguments, up to the terminating slash, are consumed
							' from this file so they are not stored as data lines.
							readKeyWordArguments(tFILETYPE, zArgs, nArgs, qFound)
							If Not qFound Then GoTo finishedLoad
							getIncludeFileName(zArgs, nArgs, zIncFile, qFound)
							' The include file is loaded recursively with the same root path, into
							' the same global tables, so its lines appear where the INCLUDE stood.
							' The returned flag is not checked, so a missing include only shows
							' its message and reading goes on here.
							LoadEclipseData(zRootPath, zIncFile, qFound)     'Should include the start of the next keyword as well!!!
							tFILETYPE.iBufPos = 0               ' Should read from the buffer and that appears to reset
						ElseIf zKeyWord.Substring(0, 1) Like "[A-Za-z]" Then
							checkIfKeyWord(zKeyWord, iSect, iKey, j, IsSect_G, qFound)
							' A section header always closes an open keyword, so a missing slash
							' cannot swallow the next section.
							If checkIfSectionHeader(zKeyWord, IsSect_G) Then
								qKeyOpen_G = False
								qRightTerminate_G = False
							End If
							'   If we have a valid keyword and we are not in the midst of parsin an existing keyword
							If iSect <> 0 And Not qKeyOpen_G Then
								checkSpecialEclipseKey(zKeyWord, qFound)
								addEclipseKeyWord(zKeyWord, qFound, qBreak)
								If Not qSilent_G Then UpdateMessage(CType(frmECL.Controls("txtReport"), TextBox), "Reading: ", zKeyWord)
								' addEclipseKeyWord hands the name back with the suffix, so the
								' suffix is removed again before the END and code checks.
								If (qBreak) Then        'we have cut the break out earlier so reassign this to the keyword
									zKeyWord = Microsoft.VisualBasic.Left(zKeyWord, Len(zKeyWord) - 8)
								End If

								' END stops only the file being read. When END sits in an include
								' file, the parent file keeps reading.
								If zKeyWord = "END" Then        'Assign END variable
									qRead = False                       ' No more read
								End If
								Application.DoEvents()

								'   Need to make the read from external files optional in the case of name change read for SUMMARY keywords
								If j >= 1000 Then
									'   Exclude the the SUMMARY extensions and special cases (DATESFLD, NAMESFLD)
									If j <= 1010 Then
										If iSection_G = 8 Then            'Append S_ to the filename for data read
											zKeyName = "S_" & zKeyWord
										Else
											zKeyName = zKeyWord
										End If

										loadEclipseArray(zKeyName, j, tFILETYPE, qFound)     'Load the arrays from external files
									End If               ' not (j<1000)
								End If

							Else         'Just assign the dataset to the array (all commments and blank data will go here)
								addEclipseLine(zBuf, qFound)
							End If
						Else
							addEclipseLine(zBuf, qFound)        'anything that is not an eclipse keyword or an INCLUDE statement  (e.g. NUMERICAL discrete data, comments)
						End If
					End If
				End If
			End If
			If Not ReadStatus(tFILETYPE) Or Not qRead Then qRead = False      'finished
		End While

		qOK = True

finishedLoad:
		CloseFile(tFILETYPE, qFound)

		Exit Sub
' Any runtime error is logged and the file is still closed; qOK stays False.
lakError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - LoadEclipseData", qFound)
		Resume finishedLoad
	End Sub

	Private Sub parseBOX(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the BOX keyword - store this data
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart As Integer, qFound, qLine As Boolean
		Dim qUsed, qOpen As Boolean
		Dim iBox(5) As Integer
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pebError

		qUsed = False
		qOpen = False

		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)

		' Start from the full current grid so that defaulted or non-numeric values such as '*'
		' keep the whole range. The order is I1 I2 J1 J2 K1 K2.
		iBox(0) = 1
		iBox(1) = NDIVIX_G
		iBox(2) = 1
		iBox(3) = NDIVIY_G
		iBox(4) = 1
		iBox(5) = NDIVIZ_G

		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					'   Check that all arguments are present
					For iLen = 1 To nArgs
						If IsNumeric(zargs(iLen - 1)) Then
							iBox(iLen - 1) = CInt(zargs(iLen - 1))
						End If
					Next iLen

					setBoxLimits(iBox(0), iBox(1), iBox(2), iBox(3), iBox(4), iBox(5), qFound)
					' Only the first non-comment line is used.
					Exit For
				End If
			Next i
		End If

		qOK = True
pebExit:
		Exit Sub
pebError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - pareBOX", qFound)
		Resume pebExit
	End Sub

	Private Sub parseDIMENS(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the DIMENS keyword - store this data
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart As Integer, qFound, qLine As Boolean
		Dim nx, ny, nz As Integer
		Dim zLine As String = ""
		Dim zargs(0), zGrid As String

		qOK = False
		On Error GoTo pdimError

		zGrid = ""
		ReDim zargs(0)

		'   Get Eclipse Element
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					'   Check that all arguments are present
					If nArgs >= 3 Then
						nx = CInt(zargs(0))           'Number of cells in grid
						ny = CInt(zargs(1))
						nz = CInt(zargs(2))

						zGrid_G = "GLOBAL"            'Set up the Global grid
						zGrid = "CARTESIAN"
						setGridDimensions(zGrid_G, zGrid, nx, ny, nz, qFound)        'Initialise the Grid properties

						iStart = 1
						iLoc = 1
						iLen = 1
						setBoxLimits(iStart, nx, iLoc, ny, iLen, nz, qFound)
						qDIMENS_G = True
						NDIVIX_G = nx
						NDIVIY_G = ny
						NDIVIZ_G = nz
						' With NMATRIX above 1, the stored Z count becomes 2*nz/(NMATRIX+1)
						' rounded by CInt; for example, nz 12 and NMATRIX 3 give 6. NMATRIX must
						' come earlier in the deck for this to apply, and the GLOBAL grid and the
						' box keep the full nz.
						If NMATRIX_G > 1 Then NDIVIZ_G = CInt(2 * NDIVIZ_G / (NMATRIX_G + 1))        'calculate the Z grid dimension (only for 2 phase model)
					End If
				End If
			Next i
		End If

		qOK = True
pdimExit:
		Exit Sub
pdimError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseDIMENS", qFound)
		Resume pdimExit
	End Sub

	Public Sub parseDUALPORO(ByRef zKey As String, ByRef qOK As Boolean)
		'+
		' Purpose - Parse the DUALPORO / DUALPERM keywords that specify the dual PERMeability model
		'           If the DUALPORO keyword is specified then two porosity keywords used (PORO / PORV) If the DUALPERM keyword is specified then the permeabilities (PERM, PERMX, PERMY, PERMZ)are used if (DUALPORO and/or DUALPERM are specified in the RUNSPEC section of the model (?)
		'-
		Dim qFound As Boolean

		qOK = False
		On Error GoTo pduError

		If zKey = "DUALPORO" Then
			qDPORO_G = True
		ElseIf zKey = "DUALPERM" Then
			' DUALPERM sets the dual porosity flag as well.
			QDPERM_G = True
			qDPORO_G = True
		End If

		qOK = True
pduExit:
		Exit Sub
pduError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseDUALPORO", qFound)
		Resume pduExit
	End Sub

	Public Sub parseAPITRACKING(ByRef zKey As String, ByRef qOK As Boolean)
		'+
		' Purpose - Parse the parseAPITRACKING keyword - set boolean global value true if API tracking option being used
		'-
		Dim qFound As Boolean

		qOK = False
		On Error GoTo papiError

		If zKey = "API" Then QAPITRACK_G = True

		qOK = True
papiExit:
		Exit Sub
papiError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseAPITRACKING", qFound)
		Resume papiExit
	End Sub

	'+
	' Purpose - Parse the GRAVDR keyword - sets Boolean Flag for gravity drainage in PROUDCTION Relative Permeability option
	'-
	Public Sub parseGRAVDR(ByRef qOK As Boolean)

		Dim qFound As Boolean
		Dim zLine As String = ""

		qOK = False
		On Error GoTo papiError
		qGRAVDR = True
		qOK = True
papiExit:
		Exit Sub
papiError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseAPITRACKING", qFound)
		Resume papiExit
	End Sub

	Private Sub parseENDBOX(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the ENDBOX keyword - resets BOX to previous value to entire grid
		'-
		Dim iLine, iLoc, iLen, iSect, iStart As Integer
		Dim qFound As Boolean
		Dim iBox(5) As Integer

		qOK = False
		On Error GoTo pebError

		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		' This resets to the whole current grid, which inside a refinement is the refined grid,
		' not GLOBAL.
		iBox(0) = 1
		iBox(1) = NDIVIX_G
		iBox(2) = 1
		iBox(3) = NDIVIY_G
		iBox(4) = 1
		iBox(5) = NDIVIZ_G
		setBoxLimits(iBox(0), iBox(1), iBox(2), iBox(3), iBox(4), iBox(5), qFound)

		qOK = True
pebExit:
		Exit Sub
pebError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseENDBOX", qFound)
		Resume pebExit
	End Sub

	Private Sub parseNMATRIX(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the NMATRIX keyword - stores number of Matrix porosities.
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0), zGrid As String

		qOK = False
		On Error GoTo pnmError

		zGrid = ""
		ReDim zargs(0)

		'   Get Eclipse Element
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					'   Check that all arguments are present
					If nArgs = 1 Then
						qNMATRIX = True
						NMATRIX_G = CInt(Int(zargs(0)))
					End If
				End If
			Next i
		End If
		qOK = True
pnmExit:
		Exit Sub
pnmError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseNMATRIX", qFound)
		Resume pnmExit
	End Sub

	Private Sub preparseKeywords(ByRef qOK As Boolean)
		'+
		' Purpose - Called as new keyword detected of block data. This is used to load information to
		'           and catch potential problems early on
		'-
		Dim zKey As String
		Dim qFound As Boolean

		qOK = False
		On Error GoTo pprkError

		zKey = ""
		' Number_KeyWords_G has not yet been raised for the keyword being added. This entry is
		' therefore the previous keyword, and its argument lines are complete.
		zKey = zKeyWords_AG(Number_KeyWords_G - 1)

		Select Case zKey
			Case "API"          'API Tracking
				parseAPITRACKING(zKey, qFound)

			Case "GRAVDR"          'Gravity drainage
				parseGRAVDR(qFound)

			Case "BOX"			'keyword incomplete
				parseBOX(qFound)

			Case "CARFIN", "RADFIN"
				parseLGR(zKey, qFound)

			Case "REFINE"
				parseREFINE(qFound)

			Case "ENDFIN"			'keyword incomplete
				parseENDFIN(qFound)

			Case "COARSEN"		'keyword incomplete
				parseCOARSEN(qFound)

			Case "DIMENS"      'Global grid dimension
				parseDIMENS(qFound)

			Case "DRSDT"             'Condition if DRSDT is applied
				parseDRSDT(qFound)

			Case "DUALPORO", "DUALPERM"        'Dual Porosity permeability model
				parseDUALPORO(zKey, qFound)

			Case "ENDBOX"		    'keyword complete
				parseENDBOX(qFound)

			Case "RESVNUM"       'Get the current number of reservoirs if the keyword is specified (to 50)
				parseRESVNUM(qFound)

			Case "SPECGRID"      'eclipse local grid keyword
				parseSPECGRID(qFound)

			Case "WELSPECS", "WELSPECL"  'Get Well and Group Names
				parseWELSPECS(qFound)

			Case "WSCTAB"            ' Water salinity table for computing water salinity given the temperature
				parseWSCTAB(qFound)

			Case "SCDPDIMS"
				parseSCDPDIMS(qFound)

			Case "AQUFLUX"             'Not an Eclipse keyword but a more GUI. Does not translate
				parseAQUFLUX(qFound)

			Case "NMATRIX"         'If two phase model is used
				parseNMATRIX(qFound)

			Case "DATES"
				parseDATE(qFound)

			Case "COMPORD"
				parseCOMPORD(qFound)

			Case "WDFAC"
				parseWDFAC(qFound)

			Case "PVDO"
				qPVDO_G = True

			Case "PVTO"
				qPVTO_G = True

			Case "PVTG"
				qPVTG_G = True

			Case "DUALPORO"
				qDPORO_G = True

			Case "DUALPERM"
				qDPORO_G = True
				qDPERM_G = True

			Case "POLYMER"
				QPOLYM_G = True

			Case "PVTWSALT"
				qPVTWSALT_G = True

		End Select

		qOK = True

pprkExit:
		Exit Sub
pprkError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - preparseKeywords", qFound)
		Resume pprkExit
	End Sub

	Private Sub parseVFP(ByRef zKey As String, ByRef qOK As Boolean)
		'+
		' Purpose - Parse the Lift Curve Tables that can be used as independent variable for tables
		'			VFPPROD and VFPINJ can share the same lift curve table generated by VFPTABL
		'			All table arguments must be integer values
		'			Assume that all arguments are on a single line
		'			Add this value to VFPINDEXMAP table unless a match is found
		'-
		Dim zLine, zargs() As String
		Dim iLen, iSect, iStart, iLoc, iLine, nArgs, i, j, iTrack As Integer
		Dim qFound As Boolean

		qOK = False
		On Error GoTo vfpError

		iTrack = 0
		zLine = ""
		zargs = New String(8) {}             'Max number of arguments
		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
				If (zLine.Substring(0, 1) <> "/") Then
					If Not String.IsNullOrEmpty(zLine) Then
						processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
						If nArgs > 0 Then
							' Only the first data line of each table keyword is recorded.
							If iTrack >= 1 Then Exit Sub        'Only the first table line is used
							iTrack += 1
							nVFPTABLE += 1
							ReDim Preserve VFPINDEXMAP(3, nVFPTABLE - 1)
							If nVFPTABLE > 1 Then
								For j = 1 To nVFPTABLE - 1
									If VFPINDEXMAP(0, j - 1) = zKey Then
										If VFPINDEXMAP(1, j - 1) = zargs(0) Then
											zLine = "Table #" & zargs(0) & "is defined more than once in the " & zKey & " keyword. Only one is kept for translation."
											If Not qSilent_G Then MsgBox(zLine)

											DataImporterDebug("DEBUG", zLine, qFound)

											' A repeated table number for the same keyword is
											' reported and its row removed again, so the first
											' definition is kept.
											nVFPTABLE -= 1                  'Two tables exist with the same number (error is being ignored)
											ReDim Preserve VFPINDEXMAP(3, nVFPTABLE - 1)
											Exit Sub
										End If
									End If
								Next j
							End If
							' Columns are the keyword, the table number, the running position and
							' the second value of the line.
							VFPINDEXMAP(0, nVFPTABLE - 1) = zKey
							VFPINDEXMAP(1, nVFPTABLE - 1) = zargs(0)
							VFPINDEXMAP(2, nVFPTABLE - 1) = nVFPTABLE.ToString
							VFPINDEXMAP(3, nVFPTABLE - 1) = zargs(1)
						End If
					End If
				End If
			End If
		Next i

		qOK = True
vfpExit:
		Exit Sub
vfpError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseVFP", qFound)
		Resume vfpExit
	End Sub

	Private Sub parseENDFIN(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the ENDFIN keyword - resets the FIN to the original GRID in dimensions
		'-
		Dim nx, ny, nz As Integer
		Dim qFound As Boolean
		Dim zGrid As String = ""

		qOK = False
		On Error GoTo pefError

		' The box is reset to the GLOBAL dimensions read back from the grid list. NDIVIX_G to
		' NDIVIZ_G are left as the last refinement set them.
		zGrid_G = "GLOBAL"            'Probably good way to pass parent Grid (GLOBAL would be good way to pass this)
		getGridDimensions(zGrid_G, zGrid, nx, ny, nz, qFound)    'Initialise the Grid properties

		Dim iStart As Integer = 1
		Dim iLoc As Integer = 1
		Dim iLen As Integer = 1
		setBoxLimits(iStart, nx, iLoc, ny, iLen, nz, qFound)

		qOK = True
pefExit:
		Exit Sub
pefError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseENDFIN", qFound)
		Resume pefExit
	End Sub

	Private Sub parseWELSPECS(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the WELSPECS or WELSPECL keywords - store Well or Group names
		'-
		Dim i, j, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim qNew, qOpen As Boolean
		Dim zLine As String = ""
		Dim zargs(0), zItem(0) As String

		qOK = False
		On Error GoTo pwsError

		ReDim zargs(0)
		ReDim zItem(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
				If zLine.Substring(0, 1) <> "/" Then
					If Not String.IsNullOrEmpty(zLine) Then
						processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
						qOpen = False
						' A record can span lines: following lines are joined until one ends with
						' a slash. i is the loop counter, so the For loop does not read the joined
						' lines again.
						While Not qOpen
							If zLine.Trim.EndsWith("/") Then
								qOpen = True
							Else
								i = i + 1
								zLine = zEclipse_AG(i - 1)
								' The earlier values are copied out first because parsing the next
								' line reuses zargs; afterwards they sit in front of the new ones.
								ReDim zItem(nArgs - 1)
								For j = 1 To nArgs
									zItem(j - 1) = zargs(j - 1)
								Next j
								processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
								ReDim Preserve zargs(nArgs + UBound(zItem))
								For j = 1 To nArgs
									zargs(j + UBound(zItem)) = zargs(j - 1)
								Next j
								For j = 1 To UBound(zItem) + 1
									zargs(j - 1) = zItem(j - 1)
								Next j
								nArgs += UBound(zItem) + 1

							End If
						End While
						'   assign the Well or Group name to zGroupName.
						'   Assing the number of wells attached to each group whilst increasing the group number totals
						NWMAXZ_G += 1        'Increment the item array
						NGMAXZ_G += 1
						If NWMAXZ_G = 1 Then            'The first array item
							' Row 0 of vGroupName_G holds the group name (the second value) and
							' row 1 the well count.
							vGroupName_G(0, 0) = zargs(1)
							vGroupName_G(1, 0) = 1

						Else
							qNew = True
							For j = 1 To NGMAXZ_G - 1
								If zargs(1) = vGroupName_G(0, j - 1) Then
									qNew = False
									' A well listed in two records is counted twice.
									vGroupName_G(1, j - 1) += 1        'increment total number of wells in the FIELD
									NGMAXZ_G -= 1
									Exit For
								End If
							Next j
							If qNew Then          'Need to increase the array size (and add a FIELD name Total)
								ReDim Preserve vGroupName_G(1, NGMAXZ_G - 1)
								vGroupName_G(0, NGMAXZ_G - 1) = zargs(1)
								vGroupName_G(1, NGMAXZ_G - 1) = 1
							End If
						End If

						' Well names are cut to 8 characters.
						iLen = zargs(0).Length
						If iLen > 8 Then
							zargs(0) = zargs(0).Substring(0, 8).Trim
						End If

						' There is one xFHF_AG entry per well record, grown 10 at a time. Each
						' entry starts unused with one-slot rate arrays.
						iFHF_G += 1
						If iFHF_G = 1 Then
							ReDim xFHF_AG(9)               'A few predefined locations
							For j = 1 To 10
								xFHF_AG(j - 1).Initialize()
							Next
						Else
							If iFHF_G > UBound(xFHF_AG) + 1 Then
								ReDim Preserve xFHF_AG(iFHF_G + 9)
								For j = UBound(xFHF_AG) - 9 To UBound(xFHF_AG)
									xFHF_AG(j - 1).Initialize()
								Next
							End If

						End If

						'   Set array length and dimension
						xFHF_AG(iFHF_G - 1).zName = zargs(0)
						xFHF_AG(iFHF_G - 1).qUsed = False
						ReDim xFHF_AG(iFHF_G - 1).zTimeRates(0)
						ReDim xFHF_AG(iFHF_G - 1).dTimeRates(8, 0)        'Then set the array dimension
						ReDim xFHF_AG(iFHF_G - 1).dWEFAC(0)        'Then set the array dimension
					End If
				End If       'not /
			End If
		Next i

		' This is the largest well count in any group, never below 1.
		NWGMAX_G = 1            'Get the maximum number of wells attached to a single group
		For i = 1 To NGMAXZ_G
			If vGroupName_G(1, i - 1) > NWGMAX_G Then NWGMAX_G = CInt(vGroupName_G(1, i - 1))
		Next i

		qOK = True
pwsExit:
		Exit Sub
pwsError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseWELSPECS", qFound)
		Resume pwsExit
	End Sub

	Private Sub parseWSCTAB(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the WSCTAB keywords - compute water salinity given temperature in degrees F
		'-
		Dim i, j, k, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pwsError

		ReDim zargs(0)
		' Room for 10 rows to start; it grows by 10 and is then trimmed to the rows found. With no
		' rows it stays 3 x 10 and qWSC_G is not set.
		ReDim zWSC_AG(2, 9)          'Maximum of 10 lines at least

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not String.IsNullOrEmpty(zLine) Then
				If zLine.Substring(0, 1) <> "/" Then
					If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
						If Not String.IsNullOrEmpty(zLine) Then
							processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
							' Lines with fewer than three values are skipped, and values past the
							' third are ignored.
							If Not nArgs < 3 Then
								If j = UBound(zWSC_AG, 2) + 1 Then
									ReDim Preserve zWSC_AG(2, j + 9)
								End If
								j += 1
								zWSC_AG(0, j - 1) = zargs(0)        'Assign the arguments
								zWSC_AG(1, j - 1) = zargs(1)
								zWSC_AG(2, j - 1) = zargs(2)
							End If
						End If
					End If
				End If
			End If
		Next i

		If j > 0 Then
			qWSC_G = True
			ReDim Preserve zWSC_AG(2, j - 1)
		End If

		qOK = True
pwsExit:
		Exit Sub
pwsError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseWSCTAB", qFound)
		Resume pwsExit
	End Sub

	Private Sub parseAQUFLUX(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the AQUFLUX keywords - add data value if item is defined
		'-
		Dim i, j, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim rTmp As Double
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pafError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					If Not nArgs < 1 Then
						j = CInt(zargs(0))
						If nArgs > 1 Then
							If zargs(1) <> "*" Then rTmp = CDbl(zargs(1))
						End If
					End If
				End If
			Next i
		End If

		qOK = True
pafExit:
		Exit Sub
pafError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseAQUFLUX", qFound)
		Resume pafExit
	End Sub

	Private Sub parseCOMPORD(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the COMPORD keywords - defines computational orderingif the keyword is specified
		'-
		Dim i, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim zOrder, zName As String
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pcoError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					If Not nArgs < 1 Then
						zName = zargs(0)
						' A missing or defaulted ('*') ordering becomes TRACK.
						If nArgs > 1 Then
							If zargs(1) <> "*" Then
								zOrder = zargs(1)
							Else
								zOrder = "TRACK"
							End If
						Else
							zOrder = "TRACK"
						End If

						nCOMPORD += 1
						ReDim Preserve zCOMPORD_AG(2, nCOMPORD - 1)
						' Each record is stamped with the date from the last DATES parsed. A
						' record before any DATES gets whatever zCurrentDate held at the start.
						zCOMPORD_AG(IS_DATE_CG - 1, nCOMPORD - 1) = zCurrentDate
						zCOMPORD_AG(IS_NAME_CG - 1, nCOMPORD - 1) = zName
						zCOMPORD_AG(IS_ORDERING_CG - 1, nCOMPORD - 1) = zOrder
					End If
				End If
			Next i
		End If

		qOK = True
pcoExit:
		Exit Sub
pcoError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseCOMPORD", qFound)
		Resume pcoExit
	End Sub

	Private Sub parseDATE(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the DATES keywords - assignes the current date if the keyword is specified
		'-
		Dim i, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pdaError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					If Not nArgs < 1 Then
						' Each date line overwrites zCurrentDate, so after a DATES keyword with
						' several lines the last one is current. Values are joined with single
						' spaces; a line with one value or more than four leaves the date
						' unchanged.
						If nArgs = 2 Then
							zCurrentDate = zargs(0) & " " & zargs(1)
						ElseIf nArgs = 3 Then
							zCurrentDate = zargs(0) & " " & zargs(1) & " " & zargs(2)
						ElseIf nArgs = 4 Then
							zCurrentDate = zargs(0) & " " & zargs(1) & " " & zargs(2) & " " & zargs(3)
						End If
					End If
				End If
			Next i
		End If

		qOK = True
pdaExit:
		Exit Sub
pdaError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseDATE", qFound)
		Resume pdaExit
	End Sub

	Private Sub parseWDFAC(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the WDFAC keyword - store this data as turbulent friction factor
		'-
		Dim i, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim zTurb, zName As String
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pwdError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					If Not nArgs < 1 Then
						zName = zargs(0)
						' A missing or defaulted factor is stored as the text '0'.
						If nArgs > 1 Then
							If zargs(1) <> "*" Then
								zTurb = zargs(1)
							Else
								zTurb = "0"
							End If
						Else
							zTurb = "0"
						End If

						' One column per record, stamped with the current date as in COMPORD.
						nTURBULACE += 1
						ReDim Preserve zTURBULACE_AG(2, nTURBULACE - 1)
						zTURBULACE_AG(IS_DATE_CG - 1, nTURBULACE - 1) = zCurrentDate
						zTURBULACE_AG(IS_NAME_CG - 1, nTURBULACE - 1) = zName
						zTURBULACE_AG(IS_TURBULACE_CG - 1, nTURBULACE - 1) = zTurb
					End If
				End If
			Next i
		End If

		qOK = True
pwdExit:
		Exit Sub
pwdError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseWDFAC", qFound)
		Resume pwdExit
	End Sub

	Private Sub parseSCDPDIMS(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the SCDPDIMS keywords. Dimensions of the OLGA/TACITE lookup tables
		'-
		Dim i, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo psdError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not String.IsNullOrEmpty(zLine) Then
				If zLine.Substring(0, 1) <> "/" Then
					If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
						If Not String.IsNullOrEmpty(zLine) Then
							processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
							' Each data line needs at least four values and overwrites the values
							' from the previous line.
							NTSCDP_G = CInt(zargs(0))
							NPSCDP_G = CInt(zargs(1))
							NTSCDA_G = CInt(zargs(2))
							NPSCDA_G = CInt(zargs(3))
						End If
					End If
				End If
			End If
		Next


		qOK = True
psdExit:
		Exit Sub
psdError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseSCDPDIMS", qFound)
		Resume psdExit
	End Sub

	Private Sub parseDRSDT(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the DRSDT keyword - All the default or if DRSDT is applied
		'-
		Dim i, iLine, iSect, iStart, iLoc, nArgs, iLen As Integer, qFound, qLine As Boolean
		Dim dVal As Single
		Dim zLine As String = ""
		Dim zargs(0), zDR As String

		qOK = False
		On Error GoTo pdrError

		zDR = ""
		ReDim zargs(0)

		'   Get DRSDT values
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					' The second value defaults to ALL, including when it is given as '*'.
					zDR = "ALL"
					If nArgs >= 1 Then
						dVal = CSng(zargs(0))

						If nArgs > 1 Then
							If zargs(1) <> "*" Then
								zDR = zargs(1)
							End If
						End If
					End If

					qDRSDT_G = True

					' There is one entry per data line; both arrays grow together and share the
					' index.
					nDRSDT += 1
					ReDim Preserve DRSDT_G(nDRSDT - 1)                  'reserve value in global array
					ReDim Preserve zDRSDT_G(nDRSDT - 1)                  'reserve value in global array

					' A negative value leaves the new slot at its zero default.
					If dVal >= 0 Then
						DRSDT_G(nDRSDT - 1) = dVal                    'assign value to global array
					End If
					zDRSDT_G(nDRSDT - 1) = zDR                    'assign value to global array

				End If
			Next i
		End If

		qOK = True
pdrExit:
		Exit Sub
pdrError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseDRSDT", qFound)
		Resume pdrExit
	End Sub

	Private Sub parseRESVNUM(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the RESVNUM keyword - stores current number of PVT data tables.
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart, iTrack As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo vnmError

		ReDim zargs(0)

		'   Get Eclipse Element
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		If iLine > 0 Then        'If no element was found then nothing to parse
			For i = iStart To iLoc
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					'   Check that all arguments are present
					If nArgs > 0 Then
						iTrack = CInt(zargs(0))
						' Only values from 2 up to NUMRES_G are taken. A value of 1, or anything
						' larger than NUMRES_G, leaves mvar_iRes unchanged.
						If iTrack > 1 Then         'Limitation is that default of 50 reservoirs is not changed if the value is  > 50
							If iTrack <= NUMRES_G Then mvar_iRes = iTrack
						End If
					End If
				End If
			Next i
		End If

		qOK = True
vnmExit:
		Exit Sub
vnmError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - pareRESVNUM", qFound)
		Resume vnmExit
	End Sub

	Private Sub parseCOARSEN(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the COARSEN keyword - this specifies a coarsening of the current grid (only nine values specified per line)
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart As Integer, qFound, qLine As Boolean
		Dim zLine As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo pcoError

		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)
		qCoasen_G = True
		' The count restarts, so columns from an earlier COARSEN are overwritten. Each data line
		' needs nine integer values and becomes one column.
		nCoarsenArgs = 0
		'   Process Line until a comment or a blank line appears
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not checkIfCommentLine(zLine) Then
				If qCoasen_G Then            'Process the line if the Coarsen flag is set to TRUE
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					nCoarsenArgs += 1
					ReDim Preserve vGridCoarsen_AG(8, nCoarsenArgs - 1)
					vGridCoarsen_AG(0, nCoarsenArgs - 1) = CInt(zargs(0))
					vGridCoarsen_AG(1, nCoarsenArgs - 1) = CInt(zargs(1))
					vGridCoarsen_AG(2, nCoarsenArgs - 1) = CInt(zargs(2))
					vGridCoarsen_AG(3, nCoarsenArgs - 1) = CInt(zargs(3))
					vGridCoarsen_AG(4, nCoarsenArgs - 1) = CInt(zargs(4))
					vGridCoarsen_AG(5, nCoarsenArgs - 1) = CInt(zargs(5))
					vGridCoarsen_AG(6, nCoarsenArgs - 1) = CInt(zargs(6))
					vGridCoarsen_AG(7, nCoarsenArgs - 1) = CInt(zargs(7))
					vGridCoarsen_AG(8, nCoarsenArgs - 1) = CInt(zargs(8))
				End If
			End If
		Next i

		qOK = True
pcoExit:
		Exit Sub
pcoError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseCOARSEN", qFound)
		Resume pcoExit
	End Sub

	Private Sub parseLGR(ByRef zKey As String, ByRef qOK As Boolean)
		'+
		' Purpose - Parse the RADFIN or CARFIN keyword - specifies a refinement section
		'			Performed to ensure that GRID is consistent with REPORT and LGR
		'			Only extract first data item - like DIMENS in the GRID block
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart, jx, jy, jz, nIx, nIy, nIz, nx, ny, nz As Integer, qFound, qLine, qOne As Boolean
		Dim zGrid, zGridType, zLine As String
		Dim zargs(0) As String

		qOK = False
		On Error GoTo plgError

		zLine = ""
		zGrid = ""
		zGridType = ""
		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)

		qOne = True
		For i = iStart To iLoc
			zLine = zEclipse_AG(i - 1)
			If Not checkIfCommentLine(zLine) Then    'The Tables are likely to be on different lines
				' Only the first non-comment line defines the refinement.
				If qOne Then
					processEclipseArgumentLine(zLine, zargs, nArgs, qFound)
					' CARFIN takes the name, I1 I2 J1 J2 K1 K2, then NX NY NZ of the refined grid,
					' at least 10 values in all.
					If zKey = "CARFIN" Then
						If nArgs >= 10 Then
							zGrid = zargs(0)             'Name of fine Grid
							jx = CInt(zargs(1))
							nIx = CInt(zargs(2))
							jy = CInt(zargs(3))
							nIy = CInt(zargs(4))
							jz = CInt(zargs(5))
							nIz = CInt(zargs(6))
							nx = CInt(zargs(7))           'Number of cells in grid
							ny = CInt(zargs(8))
							nz = CInt(zargs(9))
						End If
						zGridType = "CART"
					ElseIf zKey = "RADFIN" Then
						If nArgs >= 8 Then
							zGrid = zargs(0)             'Name of fine Grid
							jx = CInt(zargs(1))
							nIx = jx
							jy = CInt(zargs(2))
							nIy = jy
							jz = CInt(zargs(3))
							nIz = CInt(zargs(4))
							nx = CInt(zargs(5))           'Number of cells in grid
							ny = CInt(zargs(6))
							nz = CInt(zargs(7))
						End If
						zGridType = "RADIAL"
					End If

					zGrid_G = zGrid                                         'Set up the Coarsening Grid
					upDateGridData(zGrid, zGridType, zGrid_G, nx, ny, nz, DINRAD_G, jx, nIx, jy, nIy, jz, nIz, qFound)
					' The refined grid becomes the current grid and the box covers it fully, until
					' ENDFIN or a section header resets to GLOBAL.
					NDIVIX_G = nx            'Set to default grid values
					NDIVIY_G = ny
					NDIVIZ_G = nz
					jx = 1
					jy = 1
					jz = 1
					setBoxLimits(jx, nx, jy, ny, jz, nz, qFound)

					'   Set the current Grid Dimensions to the first REFINED GRID defined in the OFILE
					qOne = False
				End If
			End If
		Next i

		qOK = True
plgExit:
		Exit Sub
plgError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseLGR", qFound)
		Resume plgExit
	End Sub

	Public Sub updateEclipseLine(ByRef zEclipse As String, ByRef iSlash As Integer, ByRef LenStr As Integer, ByRef qOK As Boolean)
		'+
		' Purpose - Updates the current Eclipse Line to remove and comments at the end of the line
		'           and also remove non printed characters ASCII < 32
		'           The iCommentflag index controls the global setting as to remove/store the comment string
		'-
		Dim iLoc As Integer
		Dim qFound As Boolean

		qOK = False
		On Error GoTo uelError

		iLoc = InStr(iSlash + 1, zEclipse, "'")                'Start of a Literal String
		If iLoc > iSlash Then                                   'The first quote occurs after the first slash
			If iLoc < LenStr Then
				iSlash = InStr(iLoc, zEclipse, "/")   'End of a Literal string
			Else
				iSlash = 0                                                  'Reset the first slash
			End If
		End If

		LenStr = 0
		If (iSlash > 0) And (iSlash < LenStr) Then
			zEclipse = zEclipse.Substring(0, iSlash)
			If Not String.IsNullOrEmpty(zEclipse) Then LenStr = zEclipse.Length
		End If

		qOK = True
uelExit:
		Exit Sub
uelError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - updateEclipseLine", qFound)
		Resume uelExit
	End Sub

	Public Function ExtractKeyword(ByVal zKey As String) As String
		'+
		' Purpose - get the Eclipse Key word - which is the first item on a line
		' 			it must be limited to 8 characters and without spaces
		'-
		Dim qFound, qKeep As Boolean
		Dim zCheck As String

		qKeep = False
		On Error GoTo eekError

		If Not String.IsNullOrEmpty(zKey) Then     'Eclipse Keyword is defined in the first 8 characters of the string
			If zKey.Length > 8 Then
				zCheck = zKey.Substring(0, 8).Trim         'replace spaces on first 8 characters of the Keyword line (trailing character)
				' For these keywords the whole trimmed line is returned, arguments included, so
				' 'ROCKNUM  3' stays 'ROCKNUM  3'. Any other line longer than 8 characters yields
				' only its first 8, trimmed.
				If zCheck = "ROCKNUM" Or zCheck = "OPERNUM" Or zCheck = "RESIDNUM" _
				   Or zCheck = "PINCHNUM" Or zCheck = "SIGMAGD" Or zCheck = "SIGMAGDV" Then qKeep = True

				If Not qKeep Then
					zKey = zKey.Substring(0, 8).Trim
				Else
					zKey = zKey.Trim
				End If
			Else
				zKey = zKey.Trim
			End If

		End If

eekExit:
		Return zKey
eekError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - ExtractKeyword", qFound)
		Resume eekExit
	End Function

	Public Function processLine(ByVal zLine As String) As String
		'+
		' Purpose - evaluates the Eclipse data line: converts it to uppercase, replaces tabs by spaces and
		'           cuts off trailing comments and anything after a forward slash outside a quoted string
		'-
		Dim nLen, i As Integer
		Dim qQuote, qFound As Boolean
		Dim zChr, zPair As String

		On Error GoTo plError

		zChr = ""
		zPair = ""

		' Comment lines are returned unchanged and are not uppercased.
		If Not checkIfCommentLine(zLine) Then
			zLine = zLine.Trim.ToUpper                'Trim empty spaces and processing uppercase

			If Not String.IsNullOrEmpty(zLine) Then
				'   Convert tabs to spaces
				If InStr(1, zLine, Microsoft.VisualBasic.vbTab) > 0 Then zLine = zLine.Replace(Microsoft.VisualBasic.vbTab, " ")

				zLine = zLine.Trim
			End If

			i = 0

			qQuote = False
			If String.IsNullOrEmpty(zLine) Then
				nLen = 0
			Else
				nLen = zLine.Length
			End If

			If nLen > 0 Then
				For i = 1 To nLen
					zChr = zLine.Substring(i - 1, 1)
					zPair = "  "
					If i < nLen Then zPair = zLine.Substring(i - 1, 2)

					If qQuote Then
						If zChr = "'" Then qQuote = False
					Else
						' The slash is kept as the last character, so 'PERMX 100 / X' becomes
						' 'PERMX 100 /'. Inside single quotes a slash is ignored.
						If zChr = "/" Then            'Check for a cut off slash at the beginning of the dataline (line cut off)
							zLine = zLine.Substring(0, i)
							Exit For
						ElseIf zPair = "--" And i > 1 Then                    'We have a comment
							If Right(zLine, 8) <> "-- BREAK" Then    'Need to check for the possible break
								zLine = zLine.Substring(0, i - 1)
								Exit For
							End If
						ElseIf zChr = "'" Then                    'start of quote
							qQuote = True
						End If

					End If
				Next

			End If
		End If

plExit:
		Return zLine
plError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - processLine", qFound)
		Resume plExit
	End Function

	Private Sub parseREFINE(ByRef qOK As Boolean)
		'+
		' Purpose - Parse the REFINE keyword -
		'-
		Dim i, iLine, iLoc, nArgs, iLen, iSect, iStart, iX, iY, iZ As Integer
		Dim qFound, qLine, qOne, qRefine As Boolean
		Dim zGrid As String = "", zItem As String = ""
		Dim zargs(0) As String

		qOK = False
		On Error GoTo refError

		zGrid = ""
		ReDim zargs(0)

		'   Get Eclipse Element List
		iLen = Number_KeyWords_G
		getEclipseKeywordLimits(iLen, iSect, iStart, iLoc, iLine, qFound)

		qOne = True
		For i = iStart To iLoc
			zItem = zEclipse_AG(i - 1)
			If Not checkIfCommentLine(zItem) Then    'The Tables are likely to be on different lines
				If qOne Then
					processEclipseArgumentLine(zItem, zargs, nArgs, qFound)
					zGrid_G = zargs(0)
					qRefine = False
					' Each refined grid name is listed once, however often REFINE names it.
					If nRefineList > 0 Then
						' iLoc is reused here. The outer For bound was fixed when that loop
						' started, so this does not change the loop.
						For iLoc = 1 To nRefineList
							If zRefineList(iLoc - 1) = zGrid_G Then
								qRefine = True
								Exit For
							End If
						Next
					End If
					If Not qRefine Then
						nRefineList += 1

						ReDim Preserve zRefineList(nRefineList - 1)
						zRefineList(nRefineList - 1) = zGrid_G
						qRefineList = True
					End If
					getGridDimensions(zGrid_G, zGrid, iX, iY, iZ, qFound)    'Initialise the Grid properties
					NDIVIX_G = iX
					NDIVIY_G = iY
					NDIVIZ_G = iZ
					'   Set to default grid values
					iStart = 1
					iLoc = 1
					iLen = 1
					setBoxLimits(iStart, iX, iLoc, iY, iLen, iZ, qFound)
					qOne = False
				End If
			End If
		Next i

		qOK = True
refExit:
		Exit Sub
refError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - parseREFINE", qFound)
		Resume refExit
	End Sub

	Public Sub addEclipseKeyWord(ByRef zKey As String, ByRef qOK As Boolean, Optional ByRef qBreak As Boolean = False)
		'+
		' Purpose - Sets up the local pointer array for each Eclipse Section
		'           and the global array of Eclipse keywords for output to the Data Importer
		'           Only reads keywords if the Eclipse Forms are taken into account
		'-
		Dim iLoc, iKey As Integer
		Dim qFound As Boolean
		Dim zResults As String = ""

		qOK = False
		On Error GoTo akeError

		iLoc = IsEclipseSectionHeader(zKey)                      'Check if this is the start of a new section
		If iLoc > 0 Then
			qEclipseSection_G = EclipseSection(iLoc)
			If iSection_G <> iLoc Then              'Trap when the RUNSPEC is missed as for corrupted if EXTRACT GRID is used
				If iSection_G = 1 Then                  'RUNSPEC Not used must be done to ensure that set keywords are active
					checkRUNSPEC(qFound)                                    'Process the RUNSPEC if not used
					If qFound Then
						iSection_G = 1
						IsSect_G = iLoc
					End If
				End If
				' Close the section being left: column 1 gets its last line and column 3 its last
				' keyword index.
				If iSection_G > 0 Then
					iSections_AG(1, iSection_G - 1) = Number_Lines_G            'number of lines in the section
					iSections_AG(3, iSection_G - 1) = Number_KeyWords_G        'number of eclipse keywords defined in the section
					If Number_KeyWords_G > 0 Then
						iKeyWords_AG(3, Number_KeyWords_G - 1) = nKeyArgs_G         'number of suppot arguments /
					End If
				End If

			End If
			iSection_G = iLoc
			' Every section header resets the box to the full GLOBAL grid, so a BOX or refinement
			' left open does not carry into the next section.
			parseENDFIN(qFound)                            'Need to reset the Grid System
		End If

		' This runs before the new keyword is added. It closes the argument count of the previous
		' keyword and preparses that keyword while all of its argument lines are already stored.
		' Moving it below the increment would preparse the new keyword before it has any
		' arguments.
		If Number_KeyWords_G > 0 Then
			iKeyWords_AG(3, Number_KeyWords_G - 1) = nKeyArgs_G         'number of support arguments /
			'   Add new function to pre-parse relevant keywords during the read (such as DIMENS so that the grids can be set up
			preparseKeywords(qFound)
		End If

		If qEclipseSection_G Then
			Number_KeyWords_G += 1                             'Increment the number of keywords that have been entered
			Number_Lines_G += 1                                'Increment the number of lines

			'   Allocate more memory if needed
			If Number_Lines_G > nEclipse_G Then
				checkLoadStringArray(zEclipse_AG, Number_Lines_G, 10000, nEclipse_G, qFound)
				If Not qFound Then Exit Sub
			End If

			' Keyword names and their index rows grow together by 1000, so both tables always
			' cover Number_KeyWords_G.
			If Number_KeyWords_G > nKeyWords_G Then
				iKey = nKeyWords_G        'Initial global keyword array
				checkLoadStringArray(zKeyWords_AG, Number_KeyWords_G, 1000, iKey, qFound)
				If Not qFound Then Exit Sub
				checkLoad2DLongArray(iKeyWords_AG, Number_KeyWords_G, 1000, nKeyWords_G, qFound)
				If Not qFound Then Exit Sub
			End If

			zEclipse_AG(Number_Lines_G - 1) = zKey            'Assign current keyword to Eclipse String array

			' The keyword table keeps the '-- BREAK' suffix while the line table holds the bare
			' keyword. zKey is ByRef, so the caller gets the suffixed name back.
			If qBreak Then zKey = zKey & "-- BREAK"                'Reassign the old BREAK keyword
			zKeyWords_AG(Number_KeyWords_G - 1) = zKey                               'Assign current keyword to Eclipse String array


			If iLoc > 0 Or iSection_G = 0 Then        'Global Assignment or no RUNSPEC section in eclipse file

				' Section 0 means no header has been seen yet. Any keyword that is not global then
				' forces section 1 after a warning.
				If iSection_G = 0 Then            'Global assignments - never changes unless RUNSPEC not defined
					'   Need to add a check for possible keywords that are global and do not make a section change
					If checkIfGlobalKeyWord(zKey) Then
					Else
						zResults = "Warning: A Section Heading keyword (RUNSPEC, GRID, EDIT, etc.) maybe needed for proper conversion."
						If Not qSilent_G Then MsgBox(zResults & "Press OK to continue processing.")
						DataImporterDebug("DEBUG", zResults, qFound)
						iSection_G = 1								'This assumes that there are no Runspec keywords but due to extracts, no header present in Eclipse data set
					End If
				End If

				If iSection_G > 0 Then                  'Set default section locations (all lines)

					' Columns 0 and 1 hold the first and last line, 2 and 3 the first and last
					' keyword index. A new section starts with all four at its header line;
					' section 1 is pinned to 1.
					If iSection_G = 1 Then                  'For the special case of RUNSPEC (as it doesn't have a WELL or DATA subsection)
						iSections_AG(0, iSection_G - 1) = 1
						iSections_AG(1, iSection_G - 1) = 1
						iSections_AG(2, iSection_G - 1) = 1
						iSections_AG(3, iSection_G - 1) = 1
					Else
						iSections_AG(0, iSection_G - 1) = Number_Lines_G            'number of lines in the section
						iSections_AG(1, iSection_G - 1) = Number_Lines_G            'number of lines in the section
						iSections_AG(2, iSection_G - 1) = Number_KeyWords_G
						iSections_AG(3, iSection_G - 1) = Number_KeyWords_G
					End If
					iKeyWords_AG(3, Number_KeyWords_G - 1) = nKeyArgs_G         'number of suppot arguments /
				End If
			End If

			'   Set the section, current line, current keyword and will be broken (no support args)
			iKeyWords_AG(0, Number_KeyWords_G - 1) = iSection_G                        'the Eclipse section that the keyword is present
			iKeyWords_AG(1, Number_KeyWords_G - 1) = Number_Lines_G                        'the location where the data starts
			iKeyWords_AG(2, Number_KeyWords_G - 1) = Number_KeyWords_G
			iKeyWords_AG(3, Number_KeyWords_G - 1) = 0                          'number of arguments for the line that defines that keywords
			nKeyArgs_G = 0                                                          'Number of lines defining the keyword argument

		End If

		qOK = True
akeExit:
		Exit Sub
akeError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - addEclipseKeyword", qFound)
		Resume akeExit
	End Sub

#End Region

	Public Sub LoadEclipseDataSet(ByRef zInFile As String, ByRef zOutFile As String, ByRef qOK As Boolean)
		'+
		' Purpose - Loads the values from the Eclipse .DATA; file and stores in gloabl Variables. Loads
		'			the arrays; otherwise the data is stored on the disk. Only accessed if input file is
		'			found; LGR models only loaded if LGRs processed or if the first block is loaded only
		'-
		Dim qFound As Boolean
		Dim zFname, zPath As String
		Dim timer As DateTime

		qOK = False
		On Error GoTo l0
		zFname = ""
		zPath = ""

		Call InitialiseEclipseGlobals(qFound)

		file_SplitPath(zInFile, zPath, zFname)
		timer = DateTime.Now
		LoadEclipseData(zPath, zFname, qFound)
		If Not qFound Then Exit Sub

		' The last keyword and the last section have no successor to close them, so their line,
		' keyword and argument counts are set here.
		If iSection_G > 0 Then
			iSections_AG(1, iSection_G - 1) = Number_Lines_G
			iSections_AG(3, iSection_G - 1) = Number_KeyWords_G
			iKeyWords_AG(3, Number_KeyWords_G - 1) = nKeyArgs_G
		End If

		' This runs after loading so that whole sections are known. resetPreParse comes last to
		' restore grid dimensions that refinements changed during the read.
		processMultipleLineArgs(qFound)
		AllocateLogicalArray(Number_Lines_G, True, False, qEclipse_AG, qFound)
		AllocateLogicalArray(Number_KeyWords_G, True, False, qKeyWords_AG, qFound)

		resetPreParse(qFound)

		qOK = True
l0Exit:
		Exit Sub
l0:
		DataImporterDebug("DEBUG", ErrorToString() & " in Propsrecording - LoadEclipseDataSet", qFound)
		Resume l0Exit
	End Sub

	Public Sub LoadInternalEclipseData(ByRef zEclipse() As String, ByRef qOK As Boolean)
		'+
		' Purpose - loads the Eclipse Data Set and recordings into the global Eclipse Data structures
		' 			an existing string set of strings (zEclipse) is passed to the module. Processing is then
		'           identical to LD1, LWT and RAVE forms.
		'-
		Dim i, iLoc, iSect, iKey As Integer
		Dim qFound, qBreak As Boolean
		Dim zBuf, zKeyWord, zTest As String
		Dim zArgs() As String

		qOK = False
		On Error GoTo lakError

		zBuf = ""
		zKeyWord = ""
		zTest = ""

		ReDim zArgs(9)

		'   List Eclipse Data Sets
		iLoc = UBound(zEclipse) + 1
		For i = 1 To iLoc
			zBuf = zEclipse(i - 1)
			' Lines are only trimmed and uppercased, not passed through processLine, and INCLUDE
			' is not followed. Blank lines are dropped.
			zBuf = zBuf.Trim.ToUpper
			If zBuf = "" Then Continue For             'Empty Lines are skipped
			If String.IsNullOrEmpty(zBuf) Then
				iKey = 0
			Else
				iKey = zBuf.Length
			End If
			If iKey > 1 Then
				zTest = zBuf.Substring(0, 2)
				' Lines that start with == or -- are stored as comment lines.
				If zTest = "==" Or zTest = "--" Then        'Assign a comment or well start to the Eclipse loadline
					addEclipseLine(zBuf, qFound)
					Continue For
				End If
			End If
			If iKey > 8 Then
				zKeyWord = zBuf.Substring(0, 8).Trim
			Else
				zKeyWord = zBuf.Substring(0, iKey).Trim
			End If

			If zKeyWord.Substring(0, 1) Like "[A-Za-z]" Then       'Keyword is always the first non-blank character
				checkIfKeyWord(zKeyWord, iSect, iKey, iLoc, IsSect_G, qFound)           'If not a keyword return iSect = 0
				If iSect <> 0 Then
					qBreak = False                  'No break option for LD1 processing

					addEclipseKeyWord(zKeyWord, qFound, qBreak)
				Else
					addEclipseLine(zBuf, qFound)        'If not in a loadline/keyword then add the Eclipse dataset (and filter comments)
				End If
			Else
				addEclipseLine(zBuf, qFound)        'anything that is not an eclipse keyword (e.g. NUMERICAL discrete data, comments)
			End If
		Next i

		qOK = True
lakExit:
		Exit Sub
lakError:
		DataImporterDebug("DEBUG", ErrorToString() & " in Propsrecording - LoadInternalEclipseData", qFound)
		Resume lakExit
	End Sub

	Public Sub resetPreParse(ByRef qOK As Boolean)
		'+
		' Purpose - Adds an assembly of key variable resets to facilitate the calculations in the Eclipse
		'           data set.
		'-
		Dim qFound As Boolean

		qOK = False
		On Error GoTo rprError


		' Rows 1 to 3 of the first grid entry hold its dimensions. If all three are zero, the grid
		' is taken as 1 x 1 x 1.
		NDIVIX_G = CInt(vGrids_AG(1, 0))            'Pre-load the grid dimensions
		NDIVIY_G = CInt(vGrids_AG(2, 0))
		NDIVIZ_G = CInt(vGrids_AG(3, 0))
		If NDIVIX_G = 0 And NDIVIY_G = 0 And NDIVIZ_G = 0 Then        'Ifm DIMENS is not called but SPECGRID is used
			NDIVIX_G = 1
			NDIVIY_G = 1
			NDIVIZ_G = 1
		End If

		resetGridList(qFound)


		qOK = True
rprExit:
		Exit Sub
rprError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - resetPreParse", qFound)
		Resume rprExit
	End Sub

	Public Sub processMultipleLineArgs(ByRef qOK As Boolean)
		'+
		' Purpose - Process multiple line arguments in a keyword where single lines are not used
		'           such arguments cannot be embedded in loadline arguments
		'-
		Dim i, j, jMax, h, iLine As Integer, qComment As Boolean
		Dim zKey As String

		qOK = False
		On Error GoTo pmlError

		zKey = ""
		jMax = 9        'Set value to check through all sections (9 = maximum)
		For i = 1 To jMax
			' Columns 2 and 3 are the first and last keyword index of the section. Sections that
			' never started hold zeros and are skipped.
			j = iSections_AG(2, i - 1)        'line number
			h = iSections_AG(3, i - 1)        'Keyword
			If j > 0 And h > 0 Then
				For iLine = j To h
					zKey = zKeyWords_AG(iLine - 1)            'Need to check if we have a multiline keyword (check against each one)
					' The match is by keyword name only; the section number is not used.
					If checkForMultipleLineArgs(zKey, i) Then
						compressEclipseArgLine(iLine, qComment)
					End If
				Next iLine            'Look for an eclipse keyword
			End If
		Next

		qOK = True
pmlExit:
		Exit Sub
pmlError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - processMultipleLineArgs", qComment)
		Resume pmlExit
	End Sub

	Public Function checkForMultipleLineArgs(ByRef zKey As String, ByRef iSect As Integer) As Boolean
		'+
		' Purpose - Checks to see if the keyword is one requiring that all arguments be placed on one line
		'           (or added to the first line in a multiple argument line. Any keyword with array arguments is
		'           included in this subroutine
		'-
		Dim qFound As Boolean

		On Error GoTo cmlError
		' These keywords may spread a record over several lines. compressEclipseArgLine joins each
		' record onto one line so that later parsing can read a record from a single line.
		checkForMultipleLineArgs = False

		If zKey = "TABDIMS" Or zKey = "WELDIMS" Or zKey = "EQLDIMS" Then         'RUNSPEC Section
			checkForMultipleLineArgs = True
		ElseIf zKey = "RPTRUNSP" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "OPTION" Then
			checkForMultipleLineArgs = True
		End If

		'   GRID Section
		If zKey = "NNC" Or zKey = "FAULTS" Or zKey = "RPTGRID" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "NXFIN" Or zKey = "NRFIN" Or zKey = "NYFIN" Or zKey = "NTFIN" Or zKey = "NZFIN" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "HXFIN" Or zKey = "HYFIN" Or zKey = "HZFIN" Or zKey = "HRFIN" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "CARFIN" Or zKey = "RADFIN" Or zKey = "RADFIN4" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "MAPAXES" Or zKey = "MAPUNITS" Then       'Map data can be arranged in different lines
			checkForMultipleLineArgs = True
		ElseIf zKey = "XSTC" Or zKey = "YSTC" Then       'Special case for the GRID block (need to reformat export)
			checkForMultipleLineArgs = True
		End If

		'   EDIT Section
		If zKey = "EDITNNC" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "EDITNNCR" Then
			checkForMultipleLineArgs = True
		End If

		'   PROPS Section
		If zKey = "DENSITY" Or zKey = "GRAVITY" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "ACF" Or zKey = "ACFS" Or zKey = "CALVAL" Or zKey = "CNAMES" _
			 Or zKey = "DNGL" Or zKey = "DREF" Or zKey = "DREFS" Or zKey = "GREF" _
			 Or zKey = "GREFS" Or zKey = "KVGEN" Or zKey = "LBCCOEF" Or zKey = "MW" _
			 Or zKey = "MWS" Or zKey = "NEI" Or zKey = "OMEGAA" Or zKey = "OMEGAAS" _
			 Or zKey = "OMEGAB" Or zKey = "OMEGABS" Or zKey = "PCRIT" Or zKey = "PCRITS" _
			 Or zKey = "PARACHOR" Or zKey = "RPTPROPS" Or zKey = "SSHIFT" Or zKey = "SSHIFTS" _
			 Or zKey = "TBOIL" Or zKey = "TBOILS" Or zKey = "TCRIT" Or zKey = "TCRITS" _
			 Or zKey = "VCRIT" Or zKey = "VCRITS" Or zKey = "VCRITVIS" Or zKey = "ZCRITVIS" _
			 Or zKey = "ZCRIT" Or zKey = "ZCRITS" Or zKey = "ZI" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "PVTW" Then                 'Special case for eclipse to IMEX translation
			checkForMultipleLineArgs = True
		End If

		'   REGIONS Section
		If zKey = "RPTREGS" Or zKey = "RPTREGN" Then
			checkForMultipleLineArgs = True
		End If

		'   SOLUTION Section
		If zKey = "EQUIL" Or zKey = "FIELDSEP" Or zKey = "RPTSOL" Then
			checkForMultipleLineArgs = True
		End If

		'   SCHEDULE Section
		If zKey = "GCONINJE" Or zKey = "GCONPROD" Or zKey = "GPMAINT" Or zKey = "GECON" _
			 Or zKey = "GCUTBACK" Or zKey = "GCONSALE" Or zKey = "GCONPRI" _
			 Or zKey = "GSATINJE" Or zKey = "GSATPROD" _
			 Or zKey = "GUIDERAT" Or zKey = "GRUPFUEL" Or zKey = "GRUPGR" _
			 Or zKey = "GRUPINJE" Or zKey = "GRUPPROD" Or zKey = "GRUPSALE" _
			 Or zKey = "GECON" Then 'Group data
			checkForMultipleLineArgs = True
		ElseIf zKey = "COMPDAT" Or zKey = "COMPDATL" Or zKey = "COMPRP" Or zKey = "COMPVE" Or zKey = "COMPINJK" _
			 Or zKey = "COMPIMB" Or zKey = "COMPFLSH" Or zKey = "CECON" Then      'COMPDAT Keyword - previously parsed
			checkForMultipleLineArgs = True
		ElseIf zKey = "WELSPECS" Or zKey = "WELSPECL" Or zKey = "WCONPROD" Or zKey = "WELSPECL" _
			 Or zKey = "WCONINJE" Or zKey = "WCONINJ" Or zKey = "WCONINJH" Then   'WELSPECS keyword (first one must be WELSPECS) - Well and Group definitions
			checkForMultipleLineArgs = True
		ElseIf zKey = "WELLCOMP" Or zKey = "WELLSPEC" Or zKey = "WELLGR" Or zKey = "WELLINJE" Or zKey = "WELLKBHP" _
			 Or zKey = "WELLLIM" Or zKey = "WELLOPEN" Or zKey = "WELLPROD" Or zKey = "WELLSHUT" Or zKey = "WELLSTRE" _
			 Or zKey = "WELLTARG" Or zKey = "WELLWAG" Or zKey = "WINJGAS" Or zKey = "WINJMIX" Or zKey = "WINJORD" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "WCUTBACK" Or zKey = "WAGHYSTR" Or zKey = "WCONHIST" Or zKey = "WCYCLE" Or zKey = "WDRILTIM" _
			 Or zKey = "WECON" Or zKey = "WECONINJ" Or zKey = "WELDRAW" Or zKey = "WELOPEN" Or zKey = "WELTARG" _
			 Or zKey = "WGASPROD" Or zKey = "WGORPEN" Or zKey = "WGRUPCON" Or zKey = "WLIFT" Or zKey = "WLISTARG" Or zKey = "WLISTNAM" _
			 Or zKey = "WREGROUP" Or zKey = "WTEST" Or zKey = "WTHPMAX" Then 'Well data
			checkForMultipleLineArgs = True
		ElseIf zKey = "TUNING" Or zKey = "TUNINGL" Then     'TUNING keyword
			checkForMultipleLineArgs = True
		ElseIf zKey = "CVCRIT" Or zKey = "TSCRIT" Then     'Timestep controls
			checkForMultipleLineArgs = True
		ElseIf zKey = "LGRON" Or zKey = "LGROFF" Then       'Begin LGR model
			checkForMultipleLineArgs = True
		ElseIf zKey = "VFPPROD" Or zKey = "VFPINJ" Then
			checkForMultipleLineArgs = True
		ElseIf zKey = "CHANDIMS" Or zKey = "PRIORITY" Or zKey = "RPTPRINT" Or zKey = "RPTSCHED" Or zKey = "SEPCOND" _
			 Or zKey = "PRIORITY" Then 'Part of a Future development
			checkForMultipleLineArgs = True
		ElseIf zKey = "SWINGFAC" Or zKey = "GSWINGF" Then
			checkForMultipleLineArgs = True
		End If

cmlExit:
		Exit Function
cmlError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - checkForMultipleLineArgs", qFound)
		Resume cmlExit
	End Function

	Public Sub compressEclipseArgLine(ByRef iPos As Integer, ByRef qOK As Boolean)
		Dim i, j, iSect, iStart, iLast, iCnt As Integer

		qOK = False
		On Error GoTo celError
		Dim qFound As Boolean
		Dim qOpen As Boolean = False
		Dim nArgs As Integer
		Dim zLine As String = ""

		getEclipseKeywordLimits(iPos, iSect, iStart, iLast, nArgs, qFound)        'Get the argument limits
		'Search to start of keyword for argument(s)
		If nArgs > 0 Then

			qOpen = False
			iCnt = 0
			For i = iStart To iLast
				zLine = zEclipse_AG(i - 1)
				If Not checkIfCommentLine(zLine) Then
					If InStr(1, zLine, "/") > 0 Then
						iCnt += 1
						If iCnt > 1 Then
							iCnt = i - iCnt + 1
							For j = iCnt + 1 To i
								If Not checkIfCommentLine(zEclipse_AG(j - 1)) Then
									zEclipse_AG(iCnt - 1) = zEclipse_AG(iCnt - 1) & " " & zEclipse_AG(j - 1)
									zEclipse_AG(j - 1) = ""
								End If
							Next j
						End If
						iCnt = 0
						qOpen = False
					Else
						If Not qOpen Then qOpen = True
						iCnt += 1
					End If
				Else
					' A comment before a record has started is not counted, so the record still
					' starts at its first data line.
					If Not qOpen Then
						iCnt = 0
					Else
						iCnt += 1
					End If
				End If
			Next i
		End If

		qOK = True
celExit:
		Exit Sub
celError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - compressEclipseArgLine", qFound)
		Resume celExit
	End Sub

	Public Sub checkSpecialEclipseKey(ByRef zKey As String, ByRef qOK As Boolean)
		'+
		' Purpose - Checks for keywords that allow the /n arguments to be stored on one line.
		'           These keywords can then be recieved at the first line operator
		'-
		Dim qFound As Boolean

		qOK = False

		On Error GoTo cseError

		'   Group functions
		If zKey = "ADD" Or zKey = "COPY" Or zKey = "COPYBOX" Or zKey = "EQUALS" Or zKey = "MULTIPLY" _
			 Or zKey = "ADDREG" Or zKey = "COPYREG" Or zKey = "MULTIREG" Or zKey = "EQUALREG" _
			 Or zKey = "MAXVALUE" Or zKey = "MINVALUE" Or zKey = "OPERATE" Or zKey = "OPERATER" Then
			' An open keyword keeps lines that start with names such as PORO as its own arguments
			' until a slash in the first column closes it.
			qKeyOpen_G = True

			'   Print Keywords
		ElseIf zKey = "RPTGRID" Or zKey = "RPTGRIDL" Or zKey = "RPTPROPS" Or zKey = "RPTREGS" Or zKey = "RPTRST" _
			 Or zKey = "RPTSCHED" Or zKey = "RPTSOL" Or zKey = "OUTSOL" Then
			qKeyOpen_G = True           'Multiple line input of files (used in REPORT of SOLUTION/EXPORTS output)
			' Report keywords also close on a slash later in the line, provided it comes before
			' any comment marker.
			qRightTerminate_G = True

		End If
		If zKey = "GETSOL" Then
			qKeyOpen_G = True           'Occurs in with RESTART/GETSOL Keywords
		End If

		qOK = True
cseExit:
		Exit Sub
cseError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - checkSpecialEclipseKey", qFound)
		Resume cseExit
	End Sub

#Region "General utility functions"

	Public Function EclipseSection(ByRef iSection As Integer) As Boolean
		'+
		' Purpose - Used to switch the sections on globally
		'-
		Dim qFound As Boolean

		On Error GoTo csError
		' Section numbers not listed here, including 0 and 9, are always stored. For the listed
		' ones, the flag decides whether that section's lines are kept.
		EclipseSection = True

		Select Case iSection
			Case 1          'RUNSPEC
				EclipseSection = qRUNSPEC_G
			Case 2          'GRID
				EclipseSection = qGRID_G
			Case 3          'EDIT
				EclipseSection = qEDIT_G
			Case 4          'PROPS
				EclipseSection = qPROPS_G
			Case 5          'REGIONS
				EclipseSection = qREGIONS_G
			Case 7          'SUMMARY
				EclipseSection = qSUMMARY_G
			Case 6          'SOLUTION
				EclipseSection = qSOLUTION_G
			Case 8          'SCHEDULE
				EclipseSection = qSCHEDULE_G
		End Select

csExit:
		Exit Function
csError:
		DataImporterDebug("DEBUG", ErrorToString() & " in readEclipseDataSet - EclipseSection", qFound)
		Resume csExit
	End Function

#End Region

End Module
