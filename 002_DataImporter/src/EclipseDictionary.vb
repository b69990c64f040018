Option Strict Off
Option Explicit On

Imports System.IO


Partial Module EclipseDictionary

	'enclose in Errhandler to avoid crashing when
	'keyword has more thann 'NoFields_AG' columns of data
	'or multallocation & string fields are not well defined
	'in the dictionary file

    Private Sub addEclipseKeywords_A(ByRef qOK As Boolean)
        ' A Boolean starts False in VB, so qAlpha is False until a call sets it.
        Dim qAlpha As Boolean

        ' Cleared before the error trap is set, so any failure leaves the caller with False.
        qOK = False
        On Error GoTo ErrorHandler

        addToDictionary("AAQR", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        ' Records NumKeyWords_G right after the first keyword of this block (AAQR). It must stay
        ' directly after that call, or the recorded start of the block shifts.
        iAlpha_AG(0, 0) = NumKeyWords_G
        addToDictionary("AAQT", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AAQP", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        addToDictionary("ACF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACFDET", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACFS", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        addToDictionary("ACTDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ACTION  keyword
        addToDictionary("ACTION", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACTIONG", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACTIONR", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACTIONS", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACTIONW", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ACTIONX", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        ' ACTNUM is registered with 1000 fields, while most keywords here take 1.
        addToDictionary("ACTNUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1000)
        addToDictionary("ACTPARAM", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ADD  keyword
        addToDictionary("ADD", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        ' The same keyword is registered once per deck section it may appear in, giving a separate
        ' entry for each section.
        addToDictionary("ADD", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADD", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADD", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADD", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ADDREG  keyword
        addToDictionary("ADDREG", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADDREG", "EDIT", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADDREG", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADDREG", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("ADDREG", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ADDZCORN keyword
        addToDictionary("ADDZCORN", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AMALGAM keyword
        addToDictionary("AMALGAM", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AIM keyword
        addToDictionary("AIM", "RUNSPEC", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AIMCON keyword
        addToDictionary("AIMCON", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AIMFRAC keyword
        addToDictionary("AIMFRAC", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AIMPVI keyword
        addToDictionary("AIMPVI", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ALL  keyword
        Dim NoFields As Integer
        ' NoFields is used only for ALL and ALPHANUM. Every other call passes its field count as a
        ' literal, so the 1000 set for ALPHANUM does not carry over.
        NoFields = 1
        addToDictionary("ALL", "SUMMARY", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, NoFields)

        'Start of dictionary for ALPHA  keyword
        addToDictionary("ALPHA", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for ALPHANUM  keyword
        NoFields = 1000
        addToDictionary("ALPHANUM", "REGIONS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, NoFields)

        'Start of dictionary for AMF   keyword
        addToDictionary("AMF", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AMFVD   keyword
        addToDictionary("AMFVD", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 2)

        'Start of dictionary for API   keyword
        addToDictionary("API", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("APIGROUP", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("APIVD", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 2)

        'Start of dictionary for AQANNC   keyword
        addToDictionary("AQANNC", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AQANTRC", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQCOEF   keyword
        addToDictionary("AQCOEF", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUALIST 	keyword
        addToDictionary("AQUALIST", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUANCON   keyword
        addToDictionary("AQUANCON", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUCHGAS   keyword
        addToDictionary("AQUCHGAS", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        ' AQUCHGAS is registered for both SOLUTION and SCHEDULE.
        addToDictionary("AQUCHGAS", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUCON   keyword
        addToDictionary("AQUCON", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUCT   keyword
        'AQUCT  - Data entry for Carter Tracy method ( analytical method )
        addToDictionary("AQUCT", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        ' AQUCT under SOLUTION is registered for both E100 and E300. Entries differ by variant as
        ' well as by section.
        addToDictionary("AQUCT", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AQUCT", "GRID", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AQUCT", "PROPS", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AQUCT", "SOLUTION", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUDIMS   keyword
        addToDictionary("AQUDIMS", "RUNSPEC", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUFET   keyword
        'AQUFET  - Data entry for Fetokovitch aquifer model
        addToDictionary("AQUFET", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUFETP   keyword
        addToDictionary("AQUFETP", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUFLUX   keyword
        addToDictionary("AQUFLUX", "SOLUTION", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)
        addToDictionary("AQUFLUX", "SCHEDULE", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUNNC   keyword
        addToDictionary("AQUNNC", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUNUM   keyword
        addToDictionary("AQUNUM", "GRID", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AQUTAB   keyword
        addToDictionary("AQUTAB", "PROPS", "E100", zDictionary_AG, NumKeyWords_G, qAlpha, 2)

        'Start of dictionary for AUTOCOAR keyword
        addToDictionary("AUTOCOAR", "GRID", "E200", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AUTOREF keyword
        addToDictionary("AUTOREF", "RUNSPEC", "E200", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        'Start of dictionary for AUTOSAVE keyword
        addToDictionary("AUTOSAVE", "SCHEDULE", "E300", zDictionary_AG, NumKeyWords_G, qAlpha, 1)

        ' Records NumKeyWords_G after the last keyword of this block. New keywords must be added
        ' above this line to fall inside the recorded range.
        iAlpha_AG(0, 1) = NumKeyWords_G

        ' qOK takes qAlpha as it stands after every call. It is not assigned here directly, so it
        ' is False unless the calls set it.
        qOK = qAlpha
ExitPoint:
        Exit Sub

ErrorHandler:
        ' Resume clears the error and leaves the routine. No detail of the error is kept; only qOK
        ' = False tells the caller something failed.
        Resume ExitPoint

    End Sub

End Module
