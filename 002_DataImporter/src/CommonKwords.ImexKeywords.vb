' Translates source grid-array keywords (cell sizes, permeabilities, transmissibility multipliers,
' region numbers, saturation endpoints and initial-state arrays) into starred target keywords, and
' records where the first array keyword was seen. getImexKwordEquiv is a plain lookup that returns
' the target keyword text, or an empty string when the key is not listed or an error occurs.
' setArrayKeyWordValues keeps its state in the caller's ByRef variables, so the same flag and
' position variables must be passed on every call for it to tell the first keyword from later
' ones. Both routines report runtime errors through DataImporterDebug instead of raising them.
Partial Module CommonKwords

    Public Function getImexKwordEquiv(ByRef zKey As String) As String

        Dim qDebugOK As Boolean
        On Error GoTo errHandler
        ' Set first so that any key not listed below, and any failure caught by the handler,
        ' yields an empty string the caller can test for.
        getImexKwordEquiv = ""
        ' Several source names share one target. For example, "DX" and "DR" both give "*DI", so
        ' the result alone does not identify the original key.
        Select Case zKey
            Case "DX", "DR"
                getImexKwordEquiv = "*DI"
            Case "DY", "DTHETA"
                getImexKwordEquiv = "*DJ"
            Case "DZ"
                getImexKwordEquiv = "*DK"
            Case "PERMX", "PERMR"
                getImexKwordEquiv = "*PERMI"
            Case "PERMY", "PERMTHT"
                getImexKwordEquiv = "*PERMJ"
            Case "PERMZ"
                getImexKwordEquiv = "*PERMK"
            Case "PORO"
                getImexKwordEquiv = "*POR"
            Case "LX"
                getImexKwordEquiv = "*DIFRAC"
            Case "LY"
                getImexKwordEquiv = "*DJFRAC"
            Case "LZ"
                getImexKwordEquiv = "*DKFRAC"
            Case "MULTX", "MULTR"
                getImexKwordEquiv = "*TRANSI"
            Case "MULTY", "MULTTHT"
                getImexKwordEquiv = "*TRANSJ"
            Case "MULTZ"
                getImexKwordEquiv = "*TRANSK"
            Case "MULTX-", "MULTR-"
                getImexKwordEquiv = "*TRANLI"
            Case "MULTY-", "MULTTHT-"
                getImexKwordEquiv = "*TRANLJ"
            Case "MULTZ-"
                getImexKwordEquiv = "*TRANLK"
            ' Every fault variant, with or without a trailing sign, gives the same "*TRANSF"
            ' keyword, so the direction is not carried in the result.
            Case "FAULTX", "FAULTY", "FAULTZ", "FAULTI", "FAULTJ", "FAULTK", "FAULTX-", "FAULTY-", "FAULTZ-", "FAULTI-", "FAULTJ-", "FAULTK-", "FAULTX+", "FAULTY+", "FAULTZ+", "FAULTI+", "FAULTJ+", "FAULTK+"
                getImexKwordEquiv = "*TRANSF"
            Case "MULTFLTX", "MULTFLTY", "MULTFLTZ", "MULTFLTI", "MULTFLTJ", "MULTFLTK", "MULTFLTX-", "MULTFLTY-", "MULTFLTZ-", "MULTFLTI-", "MULTFLTJ-", "MULTFLTK-", "MULTFLTX+", "MULTFLTY+", "MULTFLTZ+", "MULTFLTI+", "MULTFLTJ+", "MULTFLTK+"
                getImexKwordEquiv = "*TRANSF"
            Case "TOPS"
                getImexKwordEquiv = "*DEPTH-TOP"
            Case "NTG"
                getImexKwordEquiv = "*NETGROSS"
            Case "DZNET"
                getImexKwordEquiv = "*NETPAY"
            Case "ACTNUM"
                getImexKwordEquiv = "*NULL"
            Case "MULTNUM"
                ' Region keywords keep the source name in quotes in the result, so "FLUXNUM"
                ' returns "*TRANS_MULT_REGION 'FLUXNUM'".
                getImexKwordEquiv = "*TRANS_MULT_REGION 'MULTNUM'"
            Case "FLUXNUM"
                getImexKwordEquiv = "*TRANS_MULT_REGION 'FLUXNUM'"
            Case "OPERNUM"
                getImexKwordEquiv = "*TRANS_MULT_REGION 'OPERNUM'"
            Case "MULTPV"
                getImexKwordEquiv = "*VOLMOD"
            Case "PORV"
                getImexKwordEquiv = "*VOLMOD"
            Case "SWATINIT"
                getImexKwordEquiv = "*SWINIT"
            Case "SWCR"
                getImexKwordEquiv = "*BSWCRIT"
            Case "SOGCR"
                getImexKwordEquiv = "*BSORG"
            Case "SOWCR"
                getImexKwordEquiv = "*BSORW"
            Case "SGCR"
                getImexKwordEquiv = "*BSGCRIT"
            Case "SWL"
                getImexKwordEquiv = "*BSWCON"
            Case "DUMMY_CONNATE_LIQUID_KEY"
                getImexKwordEquiv = "*BSLCON"
            Case "SGL"
                getImexKwordEquiv = "*BSGCON"
            Case "SWU"
                getImexKwordEquiv = "*BSOIRW"
            Case "SGU"
                getImexKwordEquiv = "*BSLCON"
            Case "KRW"
                getImexKwordEquiv = "*BKRWIRO"
            Case "KRO"
                getImexKwordEquiv = "*BKROCW"
            Case "KRG"
                getImexKwordEquiv = "*BKRGCL"
            Case "KRWR"
                getImexKwordEquiv = "*BKRWRO"
            Case "KRGR"
                getImexKwordEquiv = "*BKRGRL"
            Case "KRORW"
                getImexKwordEquiv = "*BKROCRW"
            Case "KRORG"
                getImexKwordEquiv = "*BKROGCRG"
            Case "PCW"
                getImexKwordEquiv = "*PCWMAX"
            Case "PCG"
                getImexKwordEquiv = "*PCGMAX"
            Case "PVTNUM"
                getImexKwordEquiv = "*PTYPE"
            Case "EQLNUM"
                getImexKwordEquiv = "*ITYPE"
            Case "SATNUM"
                getImexKwordEquiv = "*RTYPE"
            Case "EOSNUM"
                getImexKwordEquiv = "*EOSTYPE"
            Case "ROCKNUM"
                getImexKwordEquiv = "*CTYPE"
            Case "SOIL"
                getImexKwordEquiv = "*SO"
            Case "SWAT"
                getImexKwordEquiv = "*SW"
            Case "PBUB"
                getImexKwordEquiv = "*PB"
            Case "PRESSURE"
                getImexKwordEquiv = "*PRES"
            Case "RS"
                getImexKwordEquiv = "*PB"
        End Select
exitFunction:
        Exit Function
errHandler:
        ' The error is logged and control resumes at the exit, so the function returns whatever
        ' value was assigned before the failure, normally the empty string.
        DataImporterDebug("DEBUG", ErrorToString() & " in ArrayProcessor - getImexkwordEquiv", qDebugOK)
        Resume exitFunction
    End Function

    Public Sub setArrayKeyWordValues(ByRef iPos As Integer, ByRef zGrid As String, ByRef qKey As Boolean, ByRef iKeyPos As Integer, ByRef zGridKey As String, ByRef qPrevSet As Boolean, ByRef qOK As Boolean)
        Dim qDebugOK As Boolean
        ' Cleared first so that an error, which jumps past the final assignment, leaves qOK False
        ' for the caller.
        qOK = False
        On Error GoTo errHandler
        ' Only a call made while qKey is False captures state. For example, iPos 5 with zGrid "G1"
        ' sets iKeyPos to 5 and zGridKey to "G1". A later call with iPos 9 leaves both unchanged
        ' and only sets qPrevSet to True.
        If qKey = False Then
            qKey = True
            iKeyPos = iPos
            zGridKey = zGrid
            qPrevSet = False
        Else
            qPrevSet = True
        End If
        qOK = True
exitSub:
        Exit Sub
errHandler:
        DataImporterDebug("DEBUG", ErrorToString() & " in setArrayKeyWordValues", qDebugOK)
        Resume exitSub
    End Sub
End Module
