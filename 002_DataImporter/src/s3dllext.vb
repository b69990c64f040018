' Shared array and dialog helpers for the importer. They copy Single data between flat and 3D
' shapes, replace or edit cells in a box or region, sort by index, merge ascending vectors,
' bracket a value, and ask the user for file names. Flat data is laid out with i varying fastest,
' then j, then k. Most routines set the ByRef qOK to False first and to True only on completion.
' Runtime errors are caught, logged through DataImporterDebug, then resumed to the exit, so
' callers must test qOK rather than catch exceptions. Box bounds and start positions passed in are
' 1-based, while arrays are 0-based.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module s3dllext
	
	''' <summary>
	''' Copies n values from sArrIn, starting at 1-based iStart, into sArrOut from index 0. n is the
	''' whole input length when nArr is 0, so nArr 0 only passes the bounds check with iStart 1. The
	''' byte count passed is 4 * n, four bytes per Single.
	''' </summary>
	Public Sub copySingleArray(ByRef sArrIn() As Single, ByRef sArrOut() As Single, ByRef qOK As Boolean, Optional ByRef iStart As Integer = 1, Optional ByRef nArr As Integer = 0)
		
		Dim nF As Integer
		Dim [iS] As Integer
		Dim n As Integer
		Dim nFin As Integer
		Dim qCheck As Boolean
		
		qOK = False
		On Error GoTo L1
		
		nF = UBound(sArrIn) + 1
		If nArr = 0 Then
			n = nF
		Else
			n = nArr
		End If
		
		' Example: 10 inputs, iStart 3, nArr 8 gives 3+8-1 = 10, which is not above 10, so input
		' elements 2..9 are copied. With nArr 0, n is 10, 12 exceeds 10 and the routine exits with
		' qOK False.
		If (iStart + n - 1) > nF Then Exit Sub
		
		' The output only grows. A larger array keeps its old values beyond n.
		If (UBound(sArrOut) + 1 < n) Then
			ReDim sArrOut(n - 1)
		End If
		
		[iS] = 4 * n
		
		CopyMemorySingle(sArrOut(0), sArrIn(iStart - 1), [iS])
		
		qOK = True
		
L0: 
		Exit Sub
		
		
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - copySingleArray", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Writes flat sArray into the inclusive box iL..iU, jL..jU, kL..kU of sOut, placed so that
	''' (iL, jL, kL) lands at 1-based (iPos, jPos, kPos). Values are consumed in i-fastest order.
	''' </summary>
	Public Sub copyArrayBox(ByRef sArray() As Single, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef iPos As Integer, ByRef jPos As Integer, ByRef kPos As Integer, ByRef sOut(,,) As Single, ByRef qOK As Boolean)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim nSi As Integer
		
		Dim n As Integer
		Dim jj As Integer
		Dim kk As Integer
		Dim nV As Integer
		
		Dim nSArr As Integer
		Dim nI As Integer
		Dim nJ As Integer
		Dim nK As Integer
		
		Dim iBig As Boolean
		Dim Val3D(,,) As Single
		
		Dim qSizeOK As Boolean
		
		qOK = False
		On Error GoTo L2
		
		nSArr = UBound(sArray) + 1
		nI = UBound(sOut) + 1
		nJ = UBound(sOut, 2) + 1
		nK = UBound(sOut, 3) + 1
		
		qSizeOK = False
		' Fit check on the far corner. Example: iPos 2, iL 1, iU 4 needs 2+3 = 5 <= nI. If the box
		' does not fit, nothing is written, and flow still reaches L0 with qOK True.
		If (iPos + (iU - iL) <= nI And jPos + (jU - jL) <= nJ And kPos + (kU - kL) <= nK) Then
			qSizeOK = True
		End If
		
		If qSizeOK Then
			
			iBig = False
			' With positive positions, a product of 1 means all three are 1. This test, plus the
			' nested tests, selects the case where the box is the whole of sOut and sArray holds
			' enough values.
			If (iPos * jPos * kPos) = 1 And nSArr >= nI * nJ * nK Then
				If iL = 1 Then
					If iU = nI Then
						If jL = 1 Then
							If jU = nJ Then
								If kL = 1 Then
									If kU = nK Then
										iBig = True
									End If
								End If
							End If
						End If
					End If
				End If
			End If
			
			If iBig Then
				
				nV = nI * nJ * nK * 4
				
				' .NET arrays are row-major, so a buffer dimensioned (k, j, i) keeps i fastest in
				' memory. One bulk copy then matches the flat order, and the loop below transposes
				' the buffer into sOut.
				ReDim Val3D(nK - 1, nJ - 1, nI - 1)
				
				CopyMemorySingle(Val3D(0, 0, 0), sArray(0), nV)
				
				For i = 0 To nI - 1
					For j = 0 To nJ - 1
						For k = 0 To nK - 1
							sOut(i, j, k) = Val3D(k, j, i)
						Next k
					Next j
				Next i
				
			Else
				
				' kk counts values consumed. Running out of sArray jumps to L0, leaving the rest
				' of the box unchanged, and qOK is still True.
				kk = 0
				For k = kL To kU
					nSi = kPos + k - kL
					For j = jL To jU
						n = jPos + j - jL
						For i = iL To iU
							kk = kk + 1
							If kk > nSArr Then GoTo L0
							jj = iPos + i - iL
							sOut(jj - 1, n - 1, nSi - 1) = sArray(kk - 1)
						Next i
					Next j
				Next k
				
			End If
		End If
		
L0: 
		
		qOK = True
		
L1: 
		Exit Sub
		
		
L2: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - copyArrayBox", qSizeOK)
		Resume L1
		
		
	End Sub
	
	''' <summary>
	''' Replaces every cell exactly equal to sUndef with sVal, in place. The comparison is exact
	''' Single equality.
	''' </summary>
	Public Sub process3DSingleArray(ByRef sUndef As Single, ByRef sVal As Single, ByRef sarr(,,) As Single, ByRef qOK As Boolean)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		
		Dim n As Integer
		Dim nx As Integer
		Dim ny As Integer
		Dim nz As Integer
		
		Dim qCheck As Boolean
		
		qOK = False
		On Error GoTo L1
		
		nx = UBound(sarr, 1) + 1
		ny = UBound(sarr, 2) + 1
		nz = UBound(sarr, 3) + 1
		
		
		For k = 1 To nz
			For j = 1 To ny
				For i = 1 To nx
					If sarr(i - 1, j - 1, k - 1) = sUndef Then
						sarr(i - 1, j - 1, k - 1) = sVal
					End If
				Next i
			Next j
		Next k
		
		qOK = True
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - process3DSingleArray", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Appends zStr as item nArr+1. mArr is the capacity the caller tracks, and the caller must
	''' pass both counters back unchanged between calls.
	''' </summary>
	Public Sub recordItem(ByVal zStr As String, ByRef zArr() As String, ByRef nArr As Integer, ByRef mArr As Integer, ByRef qOK As Boolean)
		
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		' Capacity grows by 100 slots at a time. Example: nArr 100 and mArr 100 grow the array to
		' 200 slots, then store at index 100.
		If (nArr + 1 > mArr) Then
			mArr = mArr + 100
			ReDim Preserve zArr(mArr - 1)
		End If
		
		nArr = nArr + 1
		zArr(nArr - 1) = zStr
		
		qOK = True
		
L0: 
		
		Exit Sub
		
L1: 
		
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - recordItem", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Copies element by element into a freshly dimensioned output, so any previous contents of
	''' iArrOut are discarded.
	''' </summary>
	Public Sub Copy2DLongArray(ByRef iArrIn(,) As Integer, ByRef iArrOut(,) As Integer, ByRef qOK As Boolean)
		
		Dim i As Integer
		Dim j As Integer
		Dim nX As Integer
		Dim nY As Integer
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nY = UBound(iArrIn, 2) + 1
		nX = UBound(iArrIn) + 1
		ReDim iArrOut(nX - 1, nY - 1)
		
		For j = 1 To nY
			For i = 1 To nX
				iArrOut(i - 1, j - 1) = iArrIn(i - 1, j - 1)
			Next i
		Next j
		
		qOK = True
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - copy2DLongArray", qCheck)
		Resume L0
L0: 
	End Sub
	
	Public Sub copy2DSingleArray(ByRef sArrIn(,) As Single, ByRef sArrOut(,) As Single, ByRef qOK As Boolean)
		
		Dim nF As Integer
		Dim MN As Integer
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nF = UBound(sArrIn, 2) + 1
		MN = UBound(sArrIn) + 1
		
		' Both arrays have the same shape after this ReDim, so one bulk byte copy of MN*nF*4 bytes
		' copies every element in order.
		ReDim sArrOut(MN - 1, nF - 1)
		
		CopyMemorySingle(sArrOut(0, 0), sArrIn(0, 0), nF * MN * 4)
		
		qOK = True
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dlltext - copy2DSingleArray", qCheck)
		Resume L0
L0: 
	End Sub
	
	
	''' <summary>
	''' Heap sort of an index array. dArr is left unchanged. iSorted receives 1-based positions into
	''' dArr in ascending order of value. Example: dArr {3,1,2} gives iSorted {2,3,1}. If all values
	''' are equal, the routine leaves iSorted untouched and returns qOK False.
	''' </summary>
	Public Sub SortIndex(ByRef dArr() As Double, ByRef iSorted() As Integer, ByRef qOK As Boolean)
		
		Dim dVal As Double
		
		Dim i As Integer
		Dim j As Integer
		Dim ii As Long
		Dim jRef As Integer
		
		Dim nArr As Integer
		Dim lArrCheck As Long
		Dim jSwap As Integer
		
		Dim qSame As Boolean
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		Call SortCheck(dArr, qSame, qCheck)
		
		If qSame Or Not qCheck Then
			Exit Sub
		End If
		
		nArr = UBound(dArr) + 1
		
		' The first decrement in the loop makes jRef equal n\2, the last parent node of a 1-based
		' heap. Heap building sifts down from there to the root.
		jRef = (nArr \ 2) + 1
		' Long arithmetic keeps n squared from overflowing Integer. The value only caps the loop.
		' Normal completion leaves through the nArr = 1 branch.
		lArrCheck = CLng(nArr) * nArr
		
		
		If (UBound(iSorted) + 1 < nArr) Then
			ReDim iSorted(nArr - 1)
		End If
		
		For i = 1 To nArr
			iSorted(i - 1) = i
		Next i
		
		For ii = 1 To lArrCheck
			
			If (jRef > 1) Then
				
				jRef = jRef - 1
				jSwap = iSorted(jRef - 1)
				dVal = dArr(jSwap - 1)
				
			Else
				
				' Extraction phase. The current maximum at the root moves to the end of the
				' shrinking heap, and the last entry is sifted down from the root.
				jSwap = iSorted(nArr - 1)
				dVal = dArr(jSwap - 1)
				iSorted(nArr - 1) = iSorted(0)
				nArr = nArr - 1
				
				If (nArr = 1) Then
					iSorted(0) = jSwap
					qOK = True
					GoTo L0
				End If
				
			End If
			
			i = jRef
			j = jRef + jRef
			
			' Sift down. Pick the larger child, move it up while dVal is smaller, and stop by
			' pushing j past nArr.
			Do While j <= nArr
				
				If (j < nArr) Then
					If (dArr(iSorted(j - 1) - 1) < dArr(iSorted(j) - 1)) Then j = j + 1
				End If
				
				If (dVal < dArr(iSorted(j - 1) - 1)) Then
					iSorted(i - 1) = iSorted(j - 1)
					i = j
					j = j + j
				Else
					j = nArr + 1
				End If
				
			Loop 
			
			iSorted(i - 1) = jSwap
			
		Next ii
		
		qOK = True
		
L0: 
		
		Exit Sub
		
L1: 
		
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - sortIndex", qCheck)
		Resume L0
		
		
	End Sub
	
	''' <summary>
	''' qSame is True only when every value equals its neighbour, meaning all values are equal. One
	''' or zero elements give qSame False.
	''' </summary>
	Public Sub SortCheck(ByRef dArr() As Double, ByRef qSame As Boolean, ByRef qOK As Boolean)
		
		Dim i As Integer
		Dim n As Integer
		Dim qCheck As Boolean
		
		
		qOK = False
		
		On Error GoTo L1
		
		qSame = True
		
		n = UBound(dArr) + 1
		
		If (n > 1) Then
			For i = 1 To n - 1
				If dArr(i - 1) <> dArr(i) Then
					qSame = False
					Exit For
				End If
			Next i
		Else
			qSame = False
		End If
		
		qOK = True
		
L0: 
		
		Exit Sub
		
L1: 
		
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - sortCheck", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Shows frmECL's open dialog and returns the chosen path in zFile. It starts in zFile's folder
	''' only if that file exists. Because of On Error Resume Next, any failure falls through to the
	''' Err check at the end.
	''' </summary>
	Public Sub LoadSavedFileName(ByVal Prompt As String, ByVal Filter_Renamed As String, ByVal def As String, ByRef zFile As String)
		
		On Error Resume Next
		' try this out for the file dialog control...
		
		Dim sP As String
		Dim zName As String
		
		sP = ""
		zName = ""
		
		If FileExists(zFile) Then
			Call file_SplitPath(zFile, sP, zName)
			frmECL.CmDialog1Open.InitialDirectory = sP
		End If
		
		frmECL.CmDialog1Open.Title = Prompt
		frmECL.CmDialog1Open.Filter = Filter_Renamed
		' Takes the last 4 characters of def, for example ".txt" from "data.txt". A def shorter
		' than 4 characters raises an error, which leaves zFile empty.
		frmECL.CmDialog1Open.DefaultExt = def.Substring(def.Length - 4, 4)
		
		frmECL.CmDialog1Open.FileName = def
		frmECL.CmDialog1Open.ShowDialog()
		zFile = frmECL.CmDialog1Open.FileName
		
		' Error number 75 is the only error that keeps the returned name. A name starting with "*"
		' counts as no selection and becomes empty.
		If Err.Number Then
			If Err.Number <> 75 Then
				zFile = ""
			End If
		Else
			If zFile.Substring(0, 1) = "*" Then
				zFile = ""
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Save-dialog counterpart. The folder is taken from any non-empty zFile without an existence
	''' check, and any error empties zFile.
	''' </summary>
	Public Sub GetSaveFileName(ByVal Prompt As String, ByVal Filter_Renamed As String, ByVal def As String, ByRef zFile As String)
		
		On Error Resume Next
		' try this out for the file dialog control...
		
		Dim sP As String
		Dim zName As String
		
		sP = ""
		zName = ""
		
		If Not String.IsNullOrEmpty(zFile) Then
			Call file_SplitPath(zFile, sP, zName)
			frmECL.CmDialog1Save.InitialDirectory = sP
		End If
		
		frmECL.CmDialog1Save.Title = Prompt
		frmECL.CmDialog1Save.Filter = Filter_Renamed
		' Takes only the last 3 characters, for example "txt" from "data.txt", unlike the 4 taken
		' by the open dialog.
		frmECL.CmDialog1Save.DefaultExt = def.Substring(def.Length - 3, 3)
		
		frmECL.CmDialog1Save.FileName = def
		frmECL.CmDialog1Save.ShowDialog()
		zFile = frmECL.CmDialog1Save.FileName
		If Err.Number Then
			zFile = ""
		Else
			If zFile.Substring(0, 1) = "*" Then
				zFile = ""
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Yes/No prompt with No as the default button. The current cursor is swapped for the default
	''' pointer while the box is shown. The result is True only for Yes. On error, the function
	''' returns False without restoring the cursor.
	''' </summary>
	Private Function getYesNo(ByRef Question As String, ByVal Prompt As String) As Boolean
		
		On Error GoTo L1
		
		Dim nStyle As Integer
		Dim Ans As Integer
		
		Dim qCheck As Boolean
		
		Dim oSavePointer As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		
		nStyle = MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2
		
		Ans = MsgBox(Question, nStyle, Prompt)
		
		If (Ans = MsgBoxResult.Yes) Then
			getYesNo = True
		Else
			getYesNo = False
		End If
		
		System.Windows.Forms.Cursor.Current = oSavePointer
		
L0: 
		
		Exit Function
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - getYesNo", qCheck)
		Resume L0
		
	End Function
	
	''' <summary>
	''' Finds 1-based neighbours iLow and iHigh in ascending xA that bracket xVal, clamping at the
	''' ends. Example: xA {0,10,20} gives 2,3 for 15, 1,2 for -5 and 2,3 for 25. A single element
	''' gives 1,1. An empty array leaves both untouched with qOK False.
	''' </summary>
	Public Sub findStraddlePoints(ByRef xVal As Double, ByRef xA() As Double, ByRef iLow As Integer, ByRef iHigh As Integer, ByRef qOK As Boolean)
		
		Dim i As Integer
		
		Dim nArr As Integer
		
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L2
		
		nArr = UBound(xA) + 1
		
		If (nArr > 1) Then
			If (xVal <= xA(0)) Then
				iLow = 1
				iHigh = 2
			ElseIf (xVal >= xA(nArr - 1)) Then 
				iLow = nArr - 1
				iHigh = nArr
			Else
				For i = 1 To nArr - 1
					If (xVal >= xA(i - 1) And xVal < xA(i)) Then
						iLow = i
						iHigh = i + 1
						Exit For
					End If
				Next i
			End If
			qOK = True
		ElseIf (nArr = 1) Then 
			iLow = 1
			iHigh = 1
			qOK = True
		End If
		
L1: 
		
		Exit Sub
		
L2: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - findStraddlePoints", qCheck)
		Resume L1
	End Sub
	
	''' <summary>
	''' Transforms dVal in place to aCoef*(dVal+bCoef)^cCoef+dCoef. The c = 1 and a = 1 branches
	''' skip the power and the multiply. Example: a 2, b 1, c 2, d 3 and dVal 4 give 2*25+3 = 53.
	''' </summary>
	Public Sub modifyValue(ByRef aCoef As Double, ByRef bCoef As Double, ByRef cCoef As Double, ByRef dCoef As Double, ByRef dVal As Double, ByRef qOK As Boolean)
		
		Dim qCheck As Boolean
		qOK = False
		
		On Error GoTo L1
		
		If cCoef = 1 Then
			If aCoef = 1 Then
				dVal = dVal + bCoef + dCoef
			Else
				dVal = aCoef * (dVal + bCoef) + dCoef
			End If
		Else
			dVal = aCoef * (dVal + bCoef) ^ cCoef + dCoef
		End If
		
		qOK = True
		
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - modifyValue", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Merges two ascending vectors into ascending dVec, treating values within dTol as one.
	''' Example: {1,2,3} and {2,4} give {1,2,3,4} with nRows 4. An empty input vector fails on its
	''' first read, which is logged and leaves qOK False.
	''' </summary>
	Public Sub createCompositeVector(ByRef dVec1() As Double, ByRef dVec2() As Double, ByRef dVec() As Double, ByRef nRows As Integer, ByRef qOK As Boolean)
		
		Dim d1 As Double
		Dim d2 As Double
		
		Dim dTol As Double = 0.0000001
		
		Dim iLoop As Integer
		Dim iRow As Integer
		Dim iC1 As Integer
		Dim iC2 As Integer
		
		Dim nR1 As Integer
		Dim nR2 As Integer
		
		Dim q1 As Boolean
		Dim q2 As Boolean
		
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nR1 = UBound(dVec1) + 1
		nR2 = UBound(dVec2) + 1
		nRows = nR1 + nR2
		ReDim dVec(nRows - 1)
		' iC1 counts values written to dVec. iRow indexes dVec1 and iC2 indexes dVec2, both
		' 1-based. q1 and q2 turn False once the current element of that vector has been consumed
		' and no next one exists.
		iC1 = 0
		iRow = 1
		iC2 = 1
		
		q1 = True
		q2 = True
		
		For iLoop = 1 To nRows
			
			If q1 And q2 Then
				d1 = dVec1(iRow - 1)
				d2 = dVec2(iC2 - 1)
				If d1 + dTol < d2 Then
					iC1 = iC1 + 1
					dVec(iC1 - 1) = d1
					Call IncrementVectorIndex(nR1, 1, iRow, q1)
				ElseIf d1 - dTol > d2 Then 
					iC1 = iC1 + 1
					dVec(iC1 - 1) = d2
					Call IncrementVectorIndex(nR2, 1, iC2, q2)
				Else
					' A tie consumes one value from each vector and keeps d1. The comparison with
					' the last written value stops a repeat.
					If iC1 > 0 Then
						If d1 > dVec(iC1 - 1) Then
							iC1 = iC1 + 1
							dVec(iC1 - 1) = d1
						End If
					Else
						iC1 = iC1 + 1
						dVec(iC1 - 1) = d1
					End If
					
					Call IncrementVectorIndex(nR1, 1, iRow, q1)
					Call IncrementVectorIndex(nR2, 1, iC2, q2)
				End If
			ElseIf q1 Then 
				' Tail phase for one remaining vector. Only values strictly greater than the last
				' written one are appended, so exact duplicates are dropped.
				d1 = dVec1(iRow - 1)
				If iC1 > 0 Then
					If d1 > dVec(iC1 - 1) Then
						iC1 = iC1 + 1
						dVec(iC1 - 1) = d1
					End If
				Else
					iC1 = iC1 + 1
					dVec(iC1 - 1) = d1
				End If
				Call IncrementVectorIndex(nR1, 1, iRow, q1)
				
			ElseIf q2 Then 
				d2 = dVec2(iC2 - 1)
				If iC1 > 0 Then
					If d2 > dVec(iC1 - 1) Then
						iC1 = iC1 + 1
						dVec(iC1 - 1) = d2
					End If
				Else
					iC1 = iC1 + 1
					dVec(iC1 - 1) = d2
				End If
				Call IncrementVectorIndex(nR2, 1, iC2, q2)
			Else
				Exit For
			End If
		Next iLoop
		
		' Trims dVec to the number of values actually written, which can be fewer than nR1+nR2.
		nRows = iC1
		ReDim Preserve dVec(nRows - 1)
		
		qOK = True
		
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - createCompositeVector", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Moves the 1-based index iRow by nInc only if the result stays within 1..nRows. Otherwise
	''' iRow is unchanged and qOK is False, which callers use as an end-of-data signal.
	''' </summary>
	Public Sub IncrementVectorIndex(ByRef nRows As Integer, ByRef nInc As Integer, ByRef iRow As Integer, ByRef qOK As Boolean)
		
		Dim iNew As Integer
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		iNew = iRow + nInc
		
		If iNew > 0 And iNew <= nRows Then
			iRow = iNew
			qOK = True
		End If
		
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - IncrementVectorIndex", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Flattens sArr3d into sarr in i-fastest order. Example: for shape 2x3x4, 0-based cell (i,j,k)
	''' lands at i + 2*j + 6*k. The transposed buffer puts i last so that one bulk copy yields that
	''' order.
	''' </summary>
	Public Sub put3DSingleArray(ByRef sArr3d(,,) As Single, ByRef sarr() As Single, ByRef qOK As Boolean)
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		
		Dim nT As Integer
		Dim nx As Integer
		Dim ny As Integer
		Dim nz As Integer
		
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nx = UBound(sArr3d, 1) + 1
		ny = UBound(sArr3d, 2) + 1
		nz = UBound(sArr3d, 3) + 1
		
		nT = nx * ny * nz
		
		ReDim sarr(nT - 1)
		
		Dim npts As Integer
		npts = nT * 4
		
		Dim Vals(,,) As Single
		ReDim Vals(nz - 1, ny - 1, nx - 1)
		
		For i = 0 To nx - 1
			For j = 0 To ny - 1
				For k = 0 To nz - 1
					Vals(k, j, i) = sArr3d(i, j, k)
				Next k
			Next j
		Next i
		
		CopyMemorySingle(sarr(0), Vals(0, 0, 0), npts)
		
		qOK = True
		
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - put3DSingleArray", qCheck)
		Resume L0
		
	End Sub
	
	''' <summary>
	''' Applies =, + or * with sVal to every cell whose iRegions value equals iRegion. iRegions must
	''' be at least as large as sarr in each dimension. If no cell matches, or zOP is none of the
	''' six names, a message is logged, but qOK still ends True.
	''' </summary>
	Public Sub set3DRegionArray(ByRef zOP As String, ByRef sVal As Single, ByRef iRegion As Integer, ByRef iRegions(,,) As Single, ByRef sarr(,,) As Single, ByRef qOK As Boolean)
		Dim i As Integer
		Dim j As Integer
		
		Dim nx As Integer
		Dim ny As Integer
		Dim nz As Integer
		
		Dim k As Integer
		Dim kk As Integer
		Dim iL As Integer
		Dim zStr As String
		
		Dim qReg As Boolean
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		zStr = ""
		
		nx = UBound(sarr, 1) + 1
		ny = UBound(sarr, 2) + 1
		nz = UBound(sarr, 3) + 1
		
		qReg = False
		
		If zOP = "=" Or zOP = "EQUALREG" Then
			
			For k = 1 To nz
				For j = 1 To ny
					For i = 1 To nx
						If iRegion = iRegions(i - 1, j - 1, k - 1) Then
							sarr(i - 1, j - 1, k - 1) = sVal
							qReg = True
						End If
					Next i
				Next j
			Next k
			
		ElseIf zOP = "+" Or zOP = "ADDREG" Then 
			
			For k = 1 To nz
				For j = 1 To ny
					For i = 1 To nx
						If iRegion = iRegions(i - 1, j - 1, k - 1) Then
							sarr(i - 1, j - 1, k - 1) = sarr(i - 1, j - 1, k - 1) + sVal
							qReg = True
						End If
					Next i
				Next j
			Next k
			
		ElseIf zOP = "*" Or zOP = "MULTIREG" Then 
			
			For k = 1 To nz
				For j = 1 To ny
					For i = 1 To nx
						If iRegion = iRegions(i - 1, j - 1, k - 1) Then
							sarr(i - 1, j - 1, k - 1) = sarr(i - 1, j - 1, k - 1) * sVal
							qReg = True
						End If
					Next i
				Next j
			Next k
		End If
		
		If Not qReg Then
			zStr = "Region " & iRegion.ToString & " has not been found in the keyword " & zOP & "."
			DataImporterDebug("DEBUG", "Region " & iRegion.ToString & " has not been found in the keyword " & zOP & ".", qCheck)
		End If
		
		qOK = True
		
L0: 
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - set3DRegionArray", qCheck)
		Resume L0
	End Sub
	
	''' <summary>
	''' Applies an operation to the inclusive 1-based box. Out-of-range bounds skip everything and
	''' leave qOK False. An unknown zOP changes nothing but returns qOK True.
	''' </summary>
	Public Sub set3DSingleArray(ByRef zOP As String, ByRef sVal As Single, ByRef iL As Integer, ByRef iU As Integer, ByRef jL As Integer, ByRef jU As Integer, ByRef kL As Integer, ByRef kU As Integer, ByRef sarr(,,) As Single, ByRef qOK As Boolean)
		Dim i As Integer
		Dim j As Integer
		
		Dim nx As Integer
		Dim ny As Integer
		Dim nz As Integer
		
		Dim k As Integer
		
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nx = UBound(sarr, 1) + 1
		ny = UBound(sarr, 2) + 1
		nz = UBound(sarr, 3) + 1
		
		If iL > 0 And iU <= nx Then
			If jL > 0 And jU <= ny Then
				If kL > 0 And kU <= nz Then
					
					If zOP = "=" Or zOP = "EQUALS" Then
						
						For k = kL To kU
							For j = jL To jU
								For i = iL To iU
									sarr(i - 1, j - 1, k - 1) = sVal
								Next i
							Next j
						Next k
						
					ElseIf zOP = "+" Or zOP = "ADD" Then 
						
						For k = kL To kU
							For j = jL To jU
								For i = iL To iU
									sarr(i - 1, j - 1, k - 1) = sarr(i - 1, j - 1, k - 1) + sVal
								Next i
							Next j
						Next k
						
					ElseIf zOP = "*" Or zOP = "MULTIPLY" Then 
						
						For k = kL To kU
							For j = jL To jU
								For i = iL To iU
									sarr(i - 1, j - 1, k - 1) = sarr(i - 1, j - 1, k - 1) * sVal
								Next i
							Next j
						Next k
						
					ElseIf zOP = ">" Or zOP = "MAXVALUE" Then 
						
						' ">" caps cells above sVal down to sVal, and "<" raises cells below sVal
						' up to it. Cells holding exactly -99999 are skipped in both.
						For k = kL To kU
							For j = jL To jU
								For i = iL To iU
									If sarr(i - 1, j - 1, k - 1) <> -99999 Then
										If sarr(i - 1, j - 1, k - 1) > sVal Then
											sarr(i - 1, j - 1, k - 1) = sVal
										End If
									End If
								Next i
							Next j
						Next k
						
					ElseIf zOP = "<" Or zOP = "MINVALUE" Then 
						
						For k = kL To kU
							For j = jL To jU
								For i = iL To iU
									If sarr(i - 1, j - 1, k - 1) <> -99999 Then
										If sarr(i - 1, j - 1, k - 1) < sVal Then
											sarr(i - 1, j - 1, k - 1) = sVal
										End If
									End If
								Next i
							Next j
						Next k
					End If
					qOK = True
				End If
			End If
		End If
L0: 
		
		Exit Sub
		
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - set3DSingleArray", qCheck)
		Resume L0
	End Sub
	
	''' <summary>
	''' Flattens into an Integer array using the caller's Nx, Ny and Nz rather than the array
	''' bounds. Each Single is converted to Integer by VB's implicit round-to-nearest, with ties
	''' going to even, so 2.5 becomes 2 and 3.5 becomes 4.
	''' </summary>
	Public Sub getLongArrayFrom3DArray(ByRef sArr3d(,,) As Single, ByRef Nx As Integer, ByRef Ny As Integer, ByRef Nz As Integer, ByRef iarr() As Integer, ByRef qOK As Boolean)
		
		
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim nXY As Integer
		Dim nC As Integer
		Dim ixn As Integer
		Dim iSlice As Integer
		Dim iColumn As Integer
		Dim qCheck As Boolean
		
		qOK = False
		
		On Error GoTo L1
		
		nXY = Nx * Ny
		nC = nXY * Nz
		
		ReDim iarr(nC - 1)
		
		For k = 1 To Nz
			
			'Start of this slice in the array
			iSlice = (k - 1) * nXY
			For j = 1 To Ny
				iColumn = iSlice + (j - 1) * Nx
				For i = 1 To Nx
					' The 1-based flat position is (k-1)*Nx*Ny + (j-1)*Nx + i, the same i-fastest
					' order used by put3DSingleArray.
					ixn = iColumn + i
					iarr(ixn - 1) = sArr3d(i - 1, j - 1, k - 1)
				Next i
			Next j
		Next k
		
		qOK = True
L0: 
		Exit Sub
L1: 
		DataImporterDebug("DEBUG", ErrorToString() & " in s3dllext - getLongArrayFrom3DArray", qCheck)
		Resume L0
		
	End Sub
End Module
