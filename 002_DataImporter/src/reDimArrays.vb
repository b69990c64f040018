' Allocates zero-based three-dimensional Single arrays and can fill every cell with a start value;
' setPVTEQLArray calls it with the grid sizes and 1.0 before reading PVTNUM and EQLNUM.
Option Strict On
Module reDimArrays

    Public Sub allocate3DSingleArray(ByRef nDim1 As Integer, ByRef nDim2 As Integer, ByRef nDim3 As Integer, _
    ByRef qDef As Boolean, ByRef sinit As Single, ByRef sArr As Single(,,), ByRef qOK As Boolean)
        qOK = False
        On Error GoTo Err_
        Dim i0 As Integer
        Dim j0 As Integer
        Dim k0 As Integer
        Dim qOKF As Boolean

        ' *** Dimension of array
        If nDim1 > 0 And nDim2 > 0 And nDim3 > 0 Then

            ReDim sArr(0 To nDim1 - 1, 0 To nDim2 - 1, 0 To nDim3 - 1)

            If qDef Then
                For k0 = 1 To nDim3
                    For j0 = 1 To nDim2
                        For i0 = 1 To nDim1
                            sArr(i0 - 1, j0 - 1, k0 - 1) = sinit
                        Next
                    Next
                Next
            End If
            ' qOK is True only when all three sizes are positive. Otherwise sArr is left as
            ' passed, and qOK stays False. For example, sizes 10, 5 and 3 give 150 cells.
            qOK = True

        End If  ' If nDim1>0 And ..

Exit_Err_:  ' Error Handling
        Exit Sub
Err_:
        DataImporterDebug("DEBUG", ErrorToString() & " in allocate3DSingleArray", qOKF)
        Resume Exit_Err_

    End Sub

End Module
