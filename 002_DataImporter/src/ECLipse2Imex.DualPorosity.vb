' Translates the dual-porosity and dual-permeability settings of an Eclipse deck into IMEX
' keywords, writing each keyword line through TransLateToken and each per-cell array through
' TransLateArray. TransLateEclipseKeysDUALPORO is the entry point: it writes the *DUALPERM or
' *DUALPOR header and *SHAPE *GK. It then hands the matrix-fracture coupling to
' TransLateEclipseKeysSIGMAGravity when gravity drainage and a matrix height are flagged, and to
' TransLateEclipseKeysSIGMA otherwise. All routines are steered by module-level flags and values
' such as QDPORO_G, qSIGMA_G, qSIGMAV_G, dSIGMA_G, dDZMTRX_G and NDIXYZ_G, which must be set
' before they run. Per-cell inputs are read from zGrid_G with ArrayProcessor.getKeywordArray and
' copied into one-dimensional arrays by s3dllext.put3DSingleArray. Each routine reports through a
' ByRef qOK that becomes True only when its body finishes without a runtime error.
Option Strict Off
Option Explicit On
Imports DataImporter.Ecl2ImexGlobals
Imports DataImporter.EclipseDictionaryGlobals
Imports DataImporter.fromLibs
Imports DataImporter.reDimArrays
Imports System.DirectoryServices.AccountManagement
Imports System.Net.Http
Imports System.IO.Compression

Partial Module ECLipse2Imex
    ''' <summary>
    ''' The procedure for the dual porosity and dual permeability options
    ''' </summary>
    ''' <param name="qOK">The return value is 'true', if the keyword is processed correctly. Otherwise, it is 'false'.</param>
    ''' <remarks></remarks>
    Public Sub TransLateEclipseKeysDUALPORO(ByRef qOK As Boolean)
        Dim zImexKey As String
        Dim zImexArg As String   'Value of memo keyword
        Dim zImexArg1 As String   'Value of memo keyword
        Dim MEMO As String  'full memo of keywords
        Dim IMEXSect As Integer
        Dim zObjectIdent As Integer
        Dim IArgType As Integer
        Dim eIMEX As Integer
        Dim NumArg As Integer
        Dim iArg As Integer
        Dim qendofdata As Boolean
        Dim cMessageType As String 'headline for message which will reported

        ' qOK starts False and is set True only at the end, so any runtime error routed to
        ' ErrHandler leaves it False.
        qOK = False
        On Error GoTo ErrHandler

        zImexKey = ""
        zImexArg = ""
        zImexArg1 = ""

        ' *DUALPERM wins when both flags are set. When neither is set, zImexKey stays empty and
        ' the header TransLateToken call below still runs with an empty key.
        If QDPERM_G Then
            zImexKey = "*DUALPERM"
        Else
            If QDPORO_G Then
                zImexKey = "*DUALPOR"
            End If
        End If

        zImexArg = ""
        zObjectIdent = 0
        IMEXSect = 0
        Dim qAddNewLine As Integer = 0
        IArgType = 0
        MEMO = ""
        ' TransLateToken takes its arguments by position, not by the local names. This call puts 2
        ' in the eighth slot, while the later calls put zObjectIdent there. What counts is the
        ' value in each slot, not which variable carries it.
        eIMEX = 2
        Call TransLateToken(zObjectIdent, IMEXSect, qAddNewLine, zImexKey, zImexArg, IArgType, MEMO, eIMEX, NumArg, iArg, qendofdata)

        ' The shape factor and the matrix-fracture coupling are written only when a dual option is
        ' active, and always after the header above.
        If QDPORO_G Or QDPERM_G Then
            zImexKey = "*SHAPE *GK"
            zImexArg = ""
            eIMEX = 0
            IArgType = 0
            qAddNewLine = 0
            IMEXSect = 0
            MEMO = ""
            ' The eighth slot carries 2 here and for *TRANSFER 1; the *PHS_SEG_MODL call passes 4
            ' instead.
            zObjectIdent = 2
            Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, qendofdata)

            ' Both operands are Boolean, so And is a logical test. The two gravity branches write
            ' the same lines and differ only in which height flag they test;
            ' TransLateEclipseKeysSIGMAGravity reads those flags itself. qDZMTRX_G is tested
            ' first, so it decides when both flags are set.
            If (qGRAVDR And qDZMTRX_G) = True Then

                zImexKey = "*TRANSFER 1"
                zImexArg = ""
                eIMEX = 0
                IArgType = 0
                qAddNewLine = 0
                IMEXSect = 0
                MEMO = ""
                zObjectIdent = 2
                Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, qendofdata)

                zImexKey = "*PHS_SEG_MODL *MODIFIED "
                zImexArg = ""
                eIMEX = 0
                IArgType = 0
                qAddNewLine = 0
                IMEXSect = 0
                MEMO = ""
                zObjectIdent = 4
                Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, qendofdata)

                ' The callee's success flag is written into qendofdata, which this routine does
                ' not inspect. The qOK of this routine therefore reflects only whether an
                ' exception reached ErrHandler.
                Call TransLateEclipseKeysSIGMAGravity(qendofdata)
            ElseIf (qGRAVDR And qDZMTRXV_G) = True Then
                zImexKey = "*TRANSFER 1"
                zImexArg = ""
                eIMEX = 0
                IArgType = 0
                qAddNewLine = 0
                IMEXSect = 0
                MEMO = ""
                zObjectIdent = 2
                Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, qendofdata)

                zImexKey = "*PHS_SEG_MODL *MODIFIED "
                zImexArg = ""
                eIMEX = 0
                IArgType = 0
                qAddNewLine = 0
                IMEXSect = 0
                MEMO = ""
                zObjectIdent = 4
                Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, qendofdata)

                Call TransLateEclipseKeysSIGMAGravity(qendofdata)
            Else
                ' Without gravity drainage plus a matrix height, only the SIGMAMF shape factor is
                ' written, with no *TRANSFER or *PHS_SEG_MODL line.
                Call TransLateEclipseKeysSIGMA(qendofdata)
            End If
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrHandler:
        ' Resume ExitHere clears the error and leaves through Exit Sub, so qOK keeps the False it
        ' was given on entry.
        cMessageType = "DEBUG"
        Call DataImporterDebug(cMessageType, ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeysDUALPORO", qendofdata)
        Resume ExitHere

    End Sub

    ''' <summary>
    ''' Writes one IMEX property line, duplicated for the matrix and fracture media when qDual is
    ''' True. For example, zImexKey "*KEY" with zImexArg "5" gives "*KEY *MATRIX 5" and then "*KEY
    ''' *FRACTURE 5". With qDual False it gives the single line "*KEY 5". The caller's IMEXSect is
    ''' passed in the eighth slot of every TransLateToken call.
    ''' </summary>
    Public Sub TransLateKeywordForDUALPORO(ByRef zImexKey As String, ByRef zImexArg As String, ByRef IMEXSect As Integer, ByRef qDual As Boolean, ByRef qOK As Boolean)
        Dim IArgType As Integer
        Dim zImexKey1 As String
        Dim zImexArg1 As String
        Dim zObjectIdent As Integer
        Dim qAddNewLine As Integer
        Dim eIMEX As Integer
        Dim MEMO As String  'full memo of keywords
        Dim NumArg As Integer
        Dim iArg As Integer
        Dim qendofdata As Boolean
        Dim cMessageType As String 'headline for message which will reported

        qOK = False
        On Error GoTo ErrHandler

        zImexKey1 = ""

        If qDual = True Then
            ' The matrix line is always written before the fracture line.
            zImexKey1 = zImexKey & " *MATRIX " & zImexArg
            qAddNewLine = 0
            zObjectIdent = 0
            IArgType = 0
            MEMO = ""
            eIMEX = 0
            zImexArg1 = ""
            ' The locals fill the slots in a different order than in the fracture call below.
            ' Every one except zImexKey1 and IMEXSect is 0 or empty, so both calls pass the same
            ' values.
            Call TransLateToken(qAddNewLine, zObjectIdent, IArgType, zImexKey1, MEMO, eIMEX, zImexArg1, IMEXSect, NumArg, iArg, qendofdata)

            zImexKey1 = zImexKey & " *FRACTURE " & zImexArg
            eIMEX = 0
            IArgType = 0
            zObjectIdent = 0
            zImexArg1 = ""
            qAddNewLine = 0
            MEMO = ""
            Call TransLateToken(eIMEX, IArgType, zObjectIdent, zImexKey1, zImexArg1, qAddNewLine, MEMO, IMEXSect, NumArg, iArg, qendofdata)
        Else
            ' Without the dual option, the key and argument are joined by one space into a single
            ' line.
            zImexKey1 = zImexKey & " " & zImexArg
            eIMEX = 0
            IArgType = 0
            zObjectIdent = 0
            zImexArg1 = ""
            qAddNewLine = 0
            MEMO = ""
            Call TransLateToken(eIMEX, IArgType, zObjectIdent, zImexKey1, zImexArg1, qAddNewLine, MEMO, IMEXSect, NumArg, iArg, qendofdata)
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrHandler:
        cMessageType = "DEBUG"
        Call DataImporterDebug(cMessageType, ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyDUALPORO", qendofdata)
        Resume ExitHere

    End Sub
    ''' <summary>
    ''' The procedure for the old version of Eclipse keywords 'SIGMA', 'SIGMAV'.
    ''' </summary>
    ''' <param name="qOK">The return value is 'true', if the keyword is processed correctly. Otherwise, it is 'false'.</param>
    ''' <remarks></remarks>
    Public Sub TransLateEclipseKeysoldSIGMA(ByRef qOK As Boolean)
        ' Converts the Eclipse shape factor into per-cell fracture spacings and writes them as
        ' *DIFRAC, followed by *DJFRAC and *DKFRAC lines. Each spacing is 2*sqrt((PERMX*MULTX +
        ' PERMY*MULTY + PERMZ*MULTZ)/(sigma*MULTX*PERMX)), where sigma is the constant dSIGMA_G or
        ' the cell's SIGMAV value.
        Dim NumberOfBlocks As Integer
        Dim l As Integer
        Dim ik As Integer
        Dim SigmaCon As Single
        Dim Sigma() As Single
        Dim DIFRAC() As Single
        Dim DIF() As Single
        Dim DJF() As Single
        Dim DKF() As Single
        Dim PERMX() As Single  'array for keyword field 'PERMX'
        Dim PERMY() As Single
        Dim PERMZ() As Single
        Dim boolSigma As Boolean
        Dim nbArray As Integer
        Dim nbActual As Integer
        Dim Huge As Single
        Dim TempArray() As Single
        Dim ag As Boolean
        Dim qKeyword As Boolean
        Dim zImexArg As String
        Dim IArgType As Integer
        Dim JArgType As Integer
        Dim zImexKey1 As String
        Dim zObjectIdent As Integer
        Dim IMEXSect As Integer
        Dim qAddNewLine As Integer
        Dim MEMO As String  'full memo of keywords
        Dim NumArg As Integer
        Dim iArg As Integer
        Dim Perm3D(,,) As Single
        Dim AllocErr As Boolean
        Dim cMessageType As String 'headline for message which will reported

        qOK = False
        On Error GoTo ErrHandler

        zImexKey1 = ""
        ' Every array starts as a one-element placeholder and the helpers replace them with
        ' grid-sized arrays. When neither qSIGMA_G nor qSIGMAV_G is set, nothing is read and
        ' nothing is written, yet qOK still ends True.
        Sigma = New Single(0) {}
        TempArray = New Single(0) {}
        DIFRAC = New Single(0) {}
        Perm3D = New Single(0, 0, 0) {}
        PERMX = New Single(0) {}
        PERMY = New Single(0) {}
        PERMZ = New Single(0) {}
        DIF = New Single(0) {}
        DJF = New Single(0) {}
        DKF = New Single(0) {}

        boolSigma = False

        If qSIGMA_G = True Or qSIGMAV_G = True Then
            ' ik, taken from iSections_AG(1, 1), is the section index passed to getKeywordArray
            ' for every grid keyword read here.
            ik = iSections_AG(1, 1)
            ' Perm3D is allocated with 0 in the fill argument and reused as the buffer for PERMX,
            ' PERMY and PERMZ. Each is copied into its own one-dimensional array, so the three
            ' share one cell order and length.
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
            Call ArrayProcessor.getKeywordArray("PERMX", zGrid_G, 2, ik, True, Perm3D, ag, AllocErr)
            Call s3dllext.put3DSingleArray(Perm3D, PERMX, AllocErr)

            Call ArrayProcessor.getKeywordArray("PERMY", zGrid_G, 2, ik, True, Perm3D, ag, AllocErr)
            Call s3dllext.put3DSingleArray(Perm3D, PERMY, AllocErr)

            Call ArrayProcessor.getKeywordArray("PERMZ", zGrid_G, 2, ik, True, Perm3D, ag, AllocErr)
            Call s3dllext.put3DSingleArray(Perm3D, PERMZ, AllocErr)

            'MULTX
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 1, Perm3D, AllocErr)
            ' Before each multiplier, Perm3D is reallocated with 1 rather than 0 in the fill
            ' argument. If the multiplier flag is off, the keyword read is skipped and DIF gets
            ' the freshly allocated buffer.
            If qMULTX_G = True Then
                Call ArrayProcessor.getKeywordArray("MULTX", zGrid_G, 3, ik, True, Perm3D, ag, AllocErr)
            End If
            Call s3dllext.put3DSingleArray(Perm3D, DIF, AllocErr)
            'MULTY
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 1, Perm3D, AllocErr)
            If qMULTY_G = True Then
                Call ArrayProcessor.getKeywordArray("MULTY", zGrid_G, 3, ik, True, Perm3D, ag, AllocErr)
            End If
            Call s3dllext.put3DSingleArray(Perm3D, DJF, AllocErr)
            'MULTZ
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 1, Perm3D, AllocErr)
            If qMULTZ_G = True Then
                Call ArrayProcessor.getKeywordArray("MULTZ", zGrid_G, 3, ik, True, Perm3D, ag, AllocErr)
            End If
            Call s3dllext.put3DSingleArray(Perm3D, DKF, AllocErr)

        End If
        ' A constant SIGMA takes precedence; the SIGMAV branch runs only when qSIGMA_G is False.
        If qSIGMA_G = True Then
            boolSigma = True
            SigmaCon = CSng(dSIGMA_G)

            ' Perm3D is allocated here only to give Sigma one element per cell; NumberOfBlocks is
            ' that length.
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
            Call s3dllext.put3DSingleArray(Perm3D, Sigma, AllocErr)

            NumberOfBlocks = UBound(Sigma) + 1

            ' With a zero constant every spacing is set to 0, so the formula, which divides by
            ' SigmaCon, is never evaluated.
            If SigmaCon <> 0 Then
                For l = 1 To NumberOfBlocks
                    ' Cells with zero MULTX or PERMX get 0, because both appear in the
                    ' denominator.
                    If DIF(l - 1) = 0 Or PERMX(l - 1) = 0 Then
                        Sigma(l - 1) = 0
                    Else
                        ' Worked example: PERMX = PERMY = PERMZ = 100, all multipliers 1 and
                        ' SigmaCon = 0.12 give (100+100+100)/(0.12*1*100) = 25. Its square root is
                        ' 5, and times 2 gives a spacing of 10.
                        Sigma(l - 1) = (Math.Sqrt(((PERMX(l - 1) * DIF(l - 1) + PERMY(l - 1) * DJF(l - 1) + PERMZ(l - 1) * DKF(l - 1)) / (SigmaCon * DIF(l - 1) * PERMX(l - 1))))) * 2
                    End If
                Next
            Else
                For l = 1 To NumberOfBlocks
                    Sigma(l - 1) = 0
                Next
            End If
        Else

            If qSIGMAV_G = True Then
                ' DIF, DJF, DKF and the permeabilities were already filled by the first block,
                ' whose condition also covers qSIGMAV_G.
                ik = iSections_AG(1, 1)
                Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
                Call ArrayProcessor.getKeywordArray("SIGMAV", zGrid_G, 2, ik, True, Perm3D, qKeyword, AllocErr)
                Call s3dllext.put3DSingleArray(Perm3D, Sigma, AllocErr)
                NumberOfBlocks = UBound(Sigma) + 1

                For l = 1 To NumberOfBlocks
                    ' This uses the same formula as the constant case, with each cell's SIGMAV as
                    ' sigma. SigmaCon serves as a per-cell scratch value, and a zero SIGMAV, MULTX
                    ' or PERMX gives 0.
                    If Sigma(l - 1) <> 0 Then
                        If DIF(l - 1) = 0 Or PERMX(l - 1) = 0 Then
                            SigmaCon = 0
                        Else
                            SigmaCon = (Math.Sqrt(((PERMX(l - 1) * DIF(l - 1) + PERMY(l - 1) * DJF(l - 1) + PERMZ(l - 1) * DKF(l - 1)) / (Sigma(l - 1) * DIF(l - 1) * PERMX(l - 1))))) * 2
                        End If
                    Else
                        SigmaCon = 0
                    End If
                    Sigma(l - 1) = SigmaCon
                Next
                boolSigma = True
            End If
        End If
        If boolSigma = True Then

            ' Only the leading half of the cells is written. nbActual is NDIXYZ_G divided by 2
            ' with integer division (2001 gives 1000), and copySingleArray is given 1 and nbActual
            ' to take that part of Sigma.
            nbArray = NDIXYZ_G
            nbActual = nbArray \ 2

            Call AllocateSingleArray(nbActual, False, Huge, TempArray, AllocErr)
            Call s3dllext.copySingleArray(Sigma, TempArray, AllocErr, 1, nbActual)

            zImexKey1 = "*DIFRAC *ALL"
            zObjectIdent = 0
            IMEXSect = 0
            qAddNewLine = 0
            MEMO = ""
            JArgType = 0
            zImexArg = ""
            IArgType = 2
            ' The keyword line is written before its values, with 2 in the eighth slot.
            Call TransLateToken(zObjectIdent, IMEXSect, qAddNewLine, zImexKey1, MEMO, JArgType, zImexArg, IArgType, NumArg, iArg, AllocErr)
            ' The count given to TransLateArray comes from TempArray's bounds after allocation,
            ' not from nbActual directly.
            IArgType = UBound(TempArray) + 1
            JArgType = 2
            Call TransLateArray(TempArray, IArgType, JArgType, AllocErr)

            ' *DJFRAC and *DKFRAC are written only as *EQUALSI keyword lines, with no array of
            ' their own.
            zImexKey1 = "*DJFRAC *EQUALSI"
            IArgType = 0
            JArgType = 0
            qAddNewLine = 0
            zImexArg = ""
            IMEXSect = 0
            MEMO = ""
            zObjectIdent = 2
            Call TransLateToken(IArgType, JArgType, qAddNewLine, zImexKey1, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, AllocErr)

            zImexKey1 = "*DKFRAC *EQUALSI"
            IArgType = 0
            JArgType = 0
            qAddNewLine = 0
            zImexArg = ""
            IMEXSect = 0
            MEMO = ""
            zObjectIdent = 2
            Call TransLateToken(IArgType, JArgType, qAddNewLine, zImexKey1, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, AllocErr)

        End If

        qOK = True
ExitHere:
        Exit Sub

ErrHandler:
        cMessageType = "DEBUG"
        Call DataImporterDebug(cMessageType, ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeyoldSIGMA", AllocErr)
        Resume ExitHere

    End Sub
    ''' <summary>
    ''' The procedure for Eclipse keywords 'SIGMA', 'SIGMAV' and 'SIGMAMF'.
    ''' </summary>
    ''' <param name="qOK">The return value is 'true', if the keyword is processed correctly. Otherwise, it is 'false'.</param>
    ''' <remarks></remarks>
    Public Sub TransLateEclipseKeysSIGMA(ByRef qOK As Boolean)
        ' Writes the shape factor directly as *SIGMAMF. A constant SIGMA becomes one *CON line,
        ' and a per-cell SIGMAV becomes an *ALL line followed by the values as read, without the
        ' permeability conversion used in TransLateEclipseKeysoldSIGMA. If neither flag is set,
        ' nothing is written and qOK still ends True.
        Dim zImexKey1 As String
        Dim zImexArg As String
        Dim IArgType As Integer
        Dim zObjectIdent As Integer
        Dim IMEXSect As Integer
        Dim qAddNewLine As Integer
        Dim MEMO As String  'full memo of keywords
        Dim eIMEX As Integer
        Dim NumArg As Integer
        Dim iArg As Integer
        Dim l As Integer
        Dim nbArray As Integer
        Dim nbActual As Integer
        Dim Huge As Single
        Dim boolSigma As Boolean
        Dim SigmaCon As Single
        Dim qKeyword As Boolean
        Dim AllocErr As Boolean
        Dim cMessageType As String 'headline for message which will reported
        Dim SIGMAV() As Single
        Dim TempArray() As Single
        Dim DIFRAC() As Single
        Dim Perm3D(,,) As Single
        Dim PERMX() As Single
        Dim PERMY() As Single
        Dim PERMZ() As Single
        Dim DIF() As Single
        Dim DJF() As Single
        Dim DKF() As Single

        qOK = False
        On Error GoTo ErrHandler

        zImexKey1 = ""
        SIGMAV = New Single(0) {}
        TempArray = New Single(0) {}
        DIFRAC = New Single(0) {}
        Perm3D = New Single(0, 0, 0) {}
        PERMX = New Single(0) {}
        PERMY = New Single(0) {}
        PERMZ = New Single(0) {}
        DIF = New Single(0) {}
        DJF = New Single(0) {}
        DKF = New Single(0) {}

        ' qSIGMA_G is tested first, so a constant SIGMA wins over SIGMAV when both are flagged.
        If qSIGMA_G = True Then
            boolSigma = True
            SigmaCon = CSng(dSIGMA_G)
            ' SigmaCon is a Single formatted with ToString, so the text follows the current
            ' culture's number format. A dSIGMA_G of 0.12 gives "*SIGMAMF *CON 0.12".
            zImexKey1 = "*SIGMAMF *CON " & SigmaCon.ToString()

            zObjectIdent = 0
            IMEXSect = 0
            qAddNewLine = 0
            zImexArg = ""
            IArgType = 0
            MEMO = ""
            eIMEX = 2
            Call TransLateToken(zObjectIdent, IMEXSect, qAddNewLine, zImexKey1, zImexArg, IArgType, MEMO, eIMEX, NumArg, iArg, AllocErr)

        ElseIf qSIGMAV_G = True Then
            ' Here l holds the section index from iSections_AG(1, 1); it is not a loop counter.
            l = iSections_AG(1, 1)
            Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
            Call ArrayProcessor.getKeywordArray("SIGMAV", zGrid_G, 2, l, True, Perm3D, qKeyword, AllocErr)
            Call s3dllext.put3DSingleArray(Perm3D, SIGMAV, AllocErr)

            ' As in the other routines, only the first NDIXYZ_G \ 2 SIGMAV values are copied and
            ' written.
            nbArray = NDIXYZ_G
            nbActual = nbArray \ 2
            Call AllocateSingleArray(nbActual, False, Huge, TempArray, AllocErr)
            Call s3dllext.copySingleArray(SIGMAV, TempArray, AllocErr, 1, nbActual)

            zImexKey1 = "*SIGMAMF *ALL"
            eIMEX = 0
            IArgType = 0
            qAddNewLine = 0
            MEMO = ""
            IMEXSect = 0
            zImexArg = ""
            zObjectIdent = 2
            ' The keyword line goes out first. TransLateArray then writes the values, with the
            ' count taken from TempArray's bounds.
            Call TransLateToken(eIMEX, IArgType, qAddNewLine, zImexKey1, MEMO, IMEXSect, zImexArg, zObjectIdent, NumArg, iArg, AllocErr)
            eIMEX = UBound(TempArray) + 1
            IArgType = 2
            Call TransLateArray(TempArray, eIMEX, IArgType, AllocErr)
        End If

        qOK = True
ExitHere:
        Exit Sub

ErrHandler:
        cMessageType = "DEBUG"
        Call DataImporterDebug(cMessageType, ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeySIGMA", AllocErr)
        Resume ExitHere

    End Sub
    ''' <summary>
    ''' The procedure for Eclipse keywords 'SIGMA', 'SIGMAV' and 'SIGMAMF' for gravity drainage
    ''' </summary>
    ''' <param name="qOK">The return value is 'true', if the keyword is processed correctly. Otherwise, it is 'false'.</param>
    ''' <remarks></remarks>
    Public Sub TransLateEclipseKeysSIGMAGravity(ByRef qOK As Boolean)
        ' Converts the shape factor into fracture spacings for gravity drainage, with sigma the
        ' SIGMA or SIGMAV value and h the matrix height. A cell with sigma/4 > 1/h² gets the
        ' spacing sqrt(2/(sigma/4 - 1/h²)). Any other cell gets sqrt(12/sigma) plus a *TRANSMF
        ' multiplier of sigma/(4*(2/spacing² + 1/h²)). Heights are written as *DKFRAC and spacings
        ' as *DIFRAC, then *DJFRAC as *EQUALSI, and *TRANSMF only if some cell took the second
        ' branch.
        Dim zImexKey1 As String
        Dim zImexArg As String
        Dim IArgType As Integer
        Dim JArgType As Integer
        Dim zObjectIdent As Integer
        Dim IMEXSect As Integer
        Dim qAddNewLine As Integer
        Dim MEMO As String  'full memo of keywords
        Dim NumArg As Integer
        Dim iArg As Integer
        Dim ik As Integer
        Dim l As Integer
        Dim NumberOfBlocks As Integer
        Dim nbArray As Integer
        Dim nbActual As Integer
        Dim MF As Single
        Dim dTemp As Single
        Dim InitValue As Single
        Dim ag As Boolean
        Dim qKeyword As Boolean
        Dim AllocErr As Boolean
        Dim cMessageType As String 'headline for message which will reported
        Dim DZMTRXV() As Single  'Eclipse array for DZMTRXV
        Dim Sigma() As Single  'Eclipse array for SIGMA
        Dim SIGMAV() As Single
        Dim PERMX() As Single
        Dim SigmaCon As Single
        Dim DZMTRXW As Single
        Dim TRANSMF() As Single
        Dim Factor As Single
        Dim RDUM As Single
        Dim Perm3D(,,) As Single 'variable with multi-dimensional indices
        Dim QTRANSMF As Boolean
        Dim Qsigma As Boolean
        Dim AVG1() As Single
        Dim AVG2() As Single

        qOK = False
        On Error GoTo ErrHandler

        zImexKey1 = ""
        InitValue = 1
        Sigma = New Single(0) {}
        DZMTRXV = New Single(0) {}
        SIGMAV = New Single(0) {}
        AVG1 = New Single(0) {}
        AVG2 = New Single(0) {}
        PERMX = New Single(0) {}
        TRANSMF = New Single(0) {}
        Perm3D = New Single(0, 0, 0) {}

        Qsigma = False
        QTRANSMF = False
        ' TRANSMF is sized for all cells with InitValue (1) as its fill argument. Cells that never
        ' reach the small-sigma branch keep that value in the *TRANSMF output.
        Call AllocateSingleArray(NDIXYZ_G, True, InitValue, TRANSMF, AllocErr)

        If qSIGMA_G = True Then
            Qsigma = True
            SigmaCon = CSng(dSIGMA_G)
            If (qDZMTRX_G = True) Then
                If (SigmaCon <> 0) Then

                    ' Worked example with sigma 0.12 and dDZMTRX_G 10: 0.12/4 = 0.03 exceeds 1/100
                    ' = 0.01, so the spacing is sqrt(2/0.02) = 10.
                    If (SigmaCon / 4 > 1 / dDZMTRX_G ^ 2) Then
                        SigmaCon = Math.Sqrt(2 / (SigmaCon / 4 - 1 / dDZMTRX_G ^ 2 + 0.00000000000000000001))
                    Else
                        ' Worked example with sigma 0.12 and dDZMTRX_G 5: 0.03 is not above 1/25 =
                        ' 0.04, so MF = 0.12 and the spacing is sqrt(12/0.12) = 10. Factor is then
                        ' 4*(0.01+0.01+0.04) = 0.24, giving TRANSMF = 0.12/0.24 = 0.5.
                        MF = SigmaCon

                        SigmaCon = Math.Sqrt(12 / (SigmaCon + 0.00000000000000000001))
                        QTRANSMF = True
                    End If
                Else
                    ' A zero SIGMA gives spacing 0 and leaves QTRANSMF False, so Factor, which
                    ' divides by RDUM², is not computed for it.
                    SigmaCon = 0
                End If
                RDUM = SigmaCon
                DZMTRXW = CSng(dDZMTRX_G)
                ' The constant spacing and height are spread over all NDIXYZ_G cells, so the
                ' shared output block below handles every case as per-cell arrays.
                Call AllocateSingleArray(NDIXYZ_G, True, RDUM, Sigma, AllocErr)
                Call AllocateSingleArray(NDIXYZ_G, True, DZMTRXW, DZMTRXV, AllocErr)
                If (QTRANSMF = True) Then
                    ' Because RDUM is sqrt(12/sigma), 1/RDUM² equals sigma/12, so Factor reduces
                    ' to 4*(sigma/6 + 1/h²).
                    Factor = CSng(4 * ((1 / RDUM ^ 2) + (1 / RDUM ^ 2) + (1 / DZMTRXW ^ 2)))
                    MF = MF / Factor
                    ' TRANSMF is reallocated with MF as the fill argument, giving every cell the
                    ' same multiplier.
                    Call AllocateSingleArray(NDIXYZ_G, True, MF, TRANSMF, AllocErr)

                End If
            Else
                If (qDZMTRXV_G = True) Then
                    ' The Sigma array first holds the per-cell DZMTRXV heights. The loops below
                    ' copy them into DZMTRXV and then overwrite Sigma with spacings.
                    ik = iSections_AG(1, 1)
                    Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
                    Call ArrayProcessor.getKeywordArray("DZMTRXV", zGrid_G, 2, ik, True, Perm3D, ag, AllocErr)
                    Call s3dllext.put3DSingleArray(Perm3D, Sigma, AllocErr)

                    NumberOfBlocks = UBound(Sigma) + 1
                    ReDim DZMTRXV(NumberOfBlocks - 1)
                    For l = 1 To NumberOfBlocks
                        If Sigma(l - 1) <> 0 Then
                            DZMTRXV(l - 1) = Sigma(l - 1)
                        Else
                            ' A cell without a height gets sqrt(12/sigma) from the constant SIGMA,
                            ' for example 10 when sigma is 0.12.
                            DZMTRXV(l - 1) = Math.Sqrt(12 / (SigmaCon + 0.00000000000000000001))
                        End If
                    Next

                    For l = 1 To NumberOfBlocks
                        ' SigmaCon is reset to the constant on each pass, because the previous
                        ' pass replaced it with a spacing.
                        SigmaCon = CSng(dSIGMA_G)

                        If Sigma(l - 1) <> 0 Then
                            If (SigmaCon / 4 > 1 / Sigma(l - 1) ^ 2) Then
                                SigmaCon = Math.Sqrt(2 / (SigmaCon / 4 - 1 / Sigma(l - 1) ^ 2 + 0.00000000000000000001))
                            Else
                                MF = SigmaCon
                                SigmaCon = Math.Sqrt(12 / (SigmaCon + 0.00000000000000000001))
                                ' Factor uses the spacing just computed and this cell's height, as
                                ' in the constant-height case.
                                Factor = CSng(4 * ((1 / SigmaCon ^ 2) + (1 / SigmaCon ^ 2) + (1 / DZMTRXV(l - 1) ^ 2)))
                                TRANSMF(l - 1) = MF / Factor
                                QTRANSMF = True
                            End If
                        Else
                            ' A cell with no height takes sqrt(12/sigma) and sets no TRANSMF
                            ' value, so its entry keeps the initial fill.
                            SigmaCon = Math.Sqrt(12 / (SigmaCon + 0.00000000000000000001))
                        End If
                        Sigma(l - 1) = SigmaCon
                    Next
                End If

            End If
        Else
            If (qSIGMAV_G = True) Then
                If (qDZMTRX_G = True) Then

                    ik = iSections_AG(1, 1)

                    Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
                    ' SIGMAV values go into Sigma, and each cell is then converted against the
                    ' constant height dDZMTRX_G.
                    Call ArrayProcessor.getKeywordArray("SIGMAV", zGrid_G, 2, ik, True, Perm3D, qKeyword, AllocErr)
                    Call s3dllext.put3DSingleArray(Perm3D, Sigma, AllocErr)

                    NumberOfBlocks = UBound(Sigma) + 1
                    For l = 1 To NumberOfBlocks
                        If Sigma(l - 1) <> 0 Then
                            If (Sigma(l - 1) / 4 > 1 / dDZMTRX_G ^ 2) Then
                                SigmaCon = Math.Sqrt(2 / (Sigma(l - 1) / 4 - 1 / dDZMTRX_G ^ 2 + 0.00000000000000000001))
                            Else
                                MF = Sigma(l - 1)
                                SigmaCon = Math.Sqrt(12 / (Sigma(l - 1) + 0.00000000000000000001))
                                Factor = CSng(4 * ((1 / SigmaCon ^ 2) + (1 / SigmaCon ^ 2) + (1 / dDZMTRX_G ^ 2)))
                                TRANSMF(l - 1) = MF / Factor
                                QTRANSMF = True
                            End If
                        Else
                            ' A zero SIGMAV gives spacing 0, and its TRANSMF entry stays at the
                            ' initial fill.
                            SigmaCon = 0
                        End If
                        Sigma(l - 1) = SigmaCon

                    Next
                    DZMTRXW = CSng(dDZMTRX_G)
                    ' The constant height is spread over all cells for the *DKFRAC output.
                    Call AllocateSingleArray(NDIXYZ_G, True, DZMTRXW, DZMTRXV, AllocErr)

                Else

                    If (qDZMTRXV_G = True) Then
                        ik = iSections_AG(1, 1)

                        Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
                        Call ArrayProcessor.getKeywordArray("SIGMAV", zGrid_G, 2, ik, True, Perm3D, qKeyword, AllocErr)
                        Call s3dllext.put3DSingleArray(Perm3D, Sigma, AllocErr)

                        ' Perm3D is reallocated between the SIGMAV and DZMTRXV reads, so each
                        ' array gets a fresh buffer.
                        Call reDimArrays.allocate3DSingleArray(Ecl2ImexGlobals.NDIVIX_G, Ecl2ImexGlobals.NDIVIY_G, Ecl2ImexGlobals.NDIVIZ_G, True, 0, Perm3D, AllocErr)
                        Call ArrayProcessor.getKeywordArray("DZMTRXV", zGrid_G, 2, ik, True, Perm3D, ag, AllocErr)
                        Call s3dllext.put3DSingleArray(Perm3D, DZMTRXV, AllocErr)

                        NumberOfBlocks = UBound(Sigma) + 1
                        For l = 1 To NumberOfBlocks
                            ' Missing heights are filled from the cell's own SIGMAV. A cell with
                            ' both values zero gets sqrt(12/1E-20), about 3.46E10, and then
                            ' spacing 0 in the next loop.
                            If DZMTRXV(l - 1) = 0 Then
                                DZMTRXV(l - 1) = Math.Sqrt(12 / (Sigma(l - 1) + 0.00000000000000000001))
                            End If
                        Next
                        ' The filling pass must finish before this loop, because the threshold and
                        ' Factor both read DZMTRXV for the same cell.
                        For l = 1 To NumberOfBlocks
                            If (Sigma(l - 1) <> 0) Then
                                If (Sigma(l - 1) / 4 > 1 / DZMTRXV(l - 1) ^ 2) Then
                                    SigmaCon = Math.Sqrt(2 / (Sigma(l - 1) / 4 - 1 / DZMTRXV(l - 1) ^ 2 + 0.00000000000000000001))
                                Else
                                    MF = Sigma(l - 1)
                                    SigmaCon = Math.Sqrt(12 / (Sigma(l - 1) + 0.00000000000000000001))
                                    Factor = CSng(4 * ((1 / SigmaCon ^ 2) + (1 / SigmaCon ^ 2) + (1 / DZMTRXV(l - 1) ^ 2)))
                                    TRANSMF(l - 1) = MF / Factor
                                    QTRANSMF = True
                                End If
                            Else
                                SigmaCon = 0
                            End If
                            Sigma(l - 1) = SigmaCon

                        Next
                    End If

                End If
                ' Qsigma is set whenever qSIGMAV_G is, regardless of which height flag was found.
                Qsigma = True

            End If
        End If

        If Qsigma = True Then
            ' Only the first NDIXYZ_G \ 2 cells of heights and spacings are copied into AVG1 and
            ' AVG2 for output.
            nbArray = NDIXYZ_G
            nbActual = nbArray \ 2
            Call AllocateSingleArray(nbActual, False, dTemp, AVG1, AllocErr)

            Call AllocateSingleArray(nbActual, False, dTemp, AVG2, AllocErr)

            Call s3dllext.copySingleArray(DZMTRXV, AVG1, AllocErr, 1, nbActual)

            Call s3dllext.copySingleArray(Sigma, AVG2, AllocErr, 1, nbActual)

            ' Heights are written first as *DKFRAC, then spacings as *DIFRAC, and each keyword
            ' line comes before its values.
            zImexKey1 = "*DKFRAC *ALL"
            zObjectIdent = 0
            IMEXSect = 0
            qAddNewLine = 0
            MEMO = ""
            JArgType = 0
            zImexArg = ""
            IArgType = 2
            Call TransLateToken(zObjectIdent, IMEXSect, qAddNewLine, zImexKey1, MEMO, JArgType, zImexArg, IArgType, NumArg, iArg, AllocErr)
            IArgType = UBound(AVG1) + 1
            JArgType = 2
            Call TransLateArray(AVG1, IArgType, JArgType, AllocErr)

            zImexKey1 = "*DIFRAC *ALL"
            IArgType = 0
            JArgType = 0
            qAddNewLine = 0
            zImexArg = ""
            IMEXSect = 0
            MEMO = ""
            zObjectIdent = 2
            Call TransLateToken(IArgType, JArgType, qAddNewLine, zImexKey1, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, AllocErr)
            IArgType = UBound(AVG2) + 1
            JArgType = 2
            Call TransLateArray(AVG2, IArgType, JArgType, AllocErr)

            zImexKey1 = "*DJFRAC *EQUALSI"
            IArgType = 0
            JArgType = 0
            qAddNewLine = 0
            zImexArg = ""
            IMEXSect = 0
            MEMO = ""
            zObjectIdent = 2
            Call TransLateToken(IArgType, JArgType, qAddNewLine, zImexKey1, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, AllocErr)

            If (QTRANSMF = True) Then
                zImexKey1 = "*TRANSMF"
                IArgType = 0
                JArgType = 0
                qAddNewLine = 0
                zImexArg = ""
                IMEXSect = 0
                MEMO = ""
                zObjectIdent = 2
                Call TransLateToken(IArgType, JArgType, qAddNewLine, zImexKey1, zImexArg, IMEXSect, MEMO, zObjectIdent, NumArg, iArg, AllocErr)
                ' AVG1 is reused for TRANSMF after its *DKFRAC values have been written, so this
                ' copy must stay after that TransLateArray call.
                Call s3dllext.copySingleArray(TRANSMF, AVG1, AllocErr, 1, nbActual)
                IArgType = UBound(AVG1) + 1
                JArgType = 2
                Call TransLateArray(AVG1, IArgType, JArgType, AllocErr)

            End If

        End If

        qOK = True
ExitHere:
        Exit Sub

ErrHandler:
        cMessageType = "DEBUG"
        Call DataImporterDebug(cMessageType, ErrorToString() & " in ECLipse2Imex - TransLateEclipseKeySIGMAGravity", AllocErr)
        Resume ExitHere
    End Sub

End Module
