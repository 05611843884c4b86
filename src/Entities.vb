' Defines the data holders for vehicle selection: named list items for manufacturers, main types
' and equipment, sets of equipment codes grouped into four filter rows, fixed-width equipment
' vectors parsed into items, and a list of main types that renders itself as an SQL filter
' condition. Items deriving from cbItem show their name wherever ToString is used for display.
' Equipment codes come from five-character strings or data rows and become AvItem and ZuordnungAv
' objects, and row assignments are stored back on each AvItem through AvVector.setRow.
Imports dorsario.utility

Module Entities

    Friend Class dataLanguage
        Friend _languageCode As String

        Public Overrides Function ToString() As String
            Return _languageCode
        End Function
        Sub New(ByVal ulanguageCode As String)
            _languageCode = ulanguageCode
        End Sub
    End Class

    ''' <summary>
    ''' Base for the named items: subclasses set _name in their constructors, and ToString returns
    ''' it so the name is what shows wherever the object is displayed through ToString.
    ''' </summary>
    Friend Class cbItem
        Friend _name As String

        Public Overrides Function ToString() As String
            Return Me._name
        End Function
    End Class

    Friend Class Hersteller
        Inherits cbItem
        Private _hstCode As String

        Public Sub New(ByVal hstCode As String, ByVal name As String)
            _hstCode = hstCode : _name = name
        End Sub

        Public Function getHstCode() As String
            Return _hstCode
        End Function
    End Class

    Friend Class Haupttyp
        Inherits cbItem

        Private _fzaCode As String
        Private _htCode As String

        Sub New(ByVal fzaCode As String, ByVal htCode As String, ByVal name As String)
            _fzaCode = fzaCode : _htCode = htCode : _name = name
        End Sub

        Public Function getHtCode() As String
            Return _htCode
        End Function

        Public Function getFzaCode() As String
            Return _fzaCode
        End Function
    End Class

    Friend Class Ausstattung
        Inherits cbItem

        Private _avCode As String
        Private _lfnrList As List(Of String) = New List(Of String)

        Sub New(ByVal avCode As String, ByVal name As String)
            _avCode = avCode : _name = name
        End Sub

        Public Function getAvCode() As String
            Return _avCode
        End Function

        ''' <summary>
        ''' The parameter has no declared type, so it arrives as Object and is converted to String
        ''' when it is added to the list.
        ''' </summary>
        Sub addLfnr(ByVal lfnr)
            _lfnrList.Add(lfnr)
        End Sub

        ''' <summary>
        ''' Returns the list object itself, so a caller that adds to or removes from the result
        ''' changes this item's list.
        ''' </summary>
        Function getLfnrList()
            Return _lfnrList
        End Function
    End Class

    ''' <summary>
    ''' Codes are kept in a HashSet, so adding the same code twice leaves a single entry.
    ''' </summary>
    Friend Class AvList
        Friend avCodeList As HashSet(Of Integer)

        Public Sub New()
            avCodeList = New HashSet(Of Integer)
        End Sub

        Sub Add(ByVal uAvCode As Integer)
            avCodeList.Add(uAvCode)
        End Sub

        ''' <summary>
        ''' Joins the codes with a comma and space in the set's enumeration order, e.g. codes 12 and
        ''' 7 give "12, 7"; an empty set gives an empty string.
        ''' </summary>
        Function GetAsString() As String
            Dim avListAsString As String = ""

            For Each av As Integer In avCodeList
                If avListAsString <> "" Then
                    avListAsString += ", "
                End If
                avListAsString += CStr(av)
            Next

            Return avListAsString
        End Function
    End Class

    ''' <summary>
    ''' The constructor creates four AvList rows, indexed 0 to 3.
    ''' </summary>
    Public Class AvFilterList
        Public AvRowFilterList As List(Of AvList)

        Public Sub New()
            AvRowFilterList = New List(Of AvList)
            For i As Integer = 0 To 3
                AvRowFilterList.Add(New AvList)
            Next
        End Sub

        ''' <summary>
        ''' uRow must be 0 to 3; any other index makes the list indexer throw
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub AddAvFilter(ByVal uRow As Integer, ByVal uAvCode As Integer)
            AvRowFilterList(uRow).avCodeList.Add(uAvCode)
        End Sub
    End Class

    Public Class HsnTsn
        Public Property hsn As String
        Public Property tsn As String

        Public Sub New(ByVal uHsn As String, ByVal uTsn As String)
            hsn = uHsn
            tsn = uTsn
        End Sub
    End Class

    Friend Class ZuordnungAv
        Property AvCode As Integer = 0
        Property Selected As Boolean = False

        Public Sub New(ByVal uValue As Integer)
            AvCode = uValue
            Selected = False
        End Sub
    End Class

    ''' <summary>
    ''' Built from one data row whose first four columns hold equipment codes and whose fifth column
    ''' holds the LFNR number.
    ''' </summary>
    Friend Class ZuordnungsRow
        Public AvCodeList As ZuordnungAv()
        Public LFNR As Integer

        Public Sub New(ByVal uValues As DataRow)
            ' ReDim with upper bound 3 gives four elements, so the loop reads columns 0 to 3 and
            ' LFNR then comes from column 4.
            ReDim AvCodeList(3)
            For i As Integer = 0 To AvCodeList.Length - 1
                AvCodeList(i) = New ZuordnungAv(CType(uValues(i), Integer))
            Next

            LFNR = CInt(uValues(AvCodeList.Length))
        End Sub
    End Class

    Public Class pdfFile
        Private _languageCode As String
        Private _filename As String

        Public Sub New(ByVal uLanguageCode As String, ByVal uFileName As String)
            _languageCode = uLanguageCode.ToLower()
            _filename = uFileName
        End Sub

        Public Overrides Function ToString() As String
            Return _languageCode
        End Function

        Public Function getLanguageCode() As String
            Return _languageCode
        End Function

        Public Function getFilename() As String
            Return _filename
        End Function
    End Class

    Friend Class dorsarioData
        Private _fzaCode As String
        Private _hstCode As String
        Private _lfnr As String

        Sub New(ByVal uFzaCode As String, ByVal uHstCode As String, ByVal uLfnr As String)
            _fzaCode = uFzaCode : _hstCode = uHstCode : _lfnr = uLfnr
        End Sub

        Public Function getFzaCode() As String
            Return _fzaCode
        End Function

        Public Function getHstCode() As String
            Return _hstCode
        End Function

        Public Function getLfnr() As String
            Return _lfnr
        End Function
    End Class

    ''' <summary>
    ''' AvRow stays -1 until a row index is given, either through the second constructor or through
    ''' AvVector.setRow.
    ''' </summary>
    Friend Class AvItem
        Public AvCode As Integer
        Public AvRow As Integer = -1
        Public Sub New(ByVal uValue As Integer)
            AvCode = uValue
        End Sub

        Public Sub New(ByVal uValue As Integer, ByVal uRowIndex As Integer)
            AvCode = uValue : AvRow = uRowIndex
        End Sub
    End Class

    Friend Class AvVector
        Public AvList() As AvItem
        ''' <summary>
        ''' Declared without a type, so it holds an Object; the constructor sets it to the number of
        ''' parsed items.
        ''' </summary>
        Property Length
        ''' <summary>
        ''' Splits the string into five-character chunks and converts each to an integer, e.g.
        ''' "0001200034" has length 10 and gives two items with codes 12 and 34. An empty string
        ''' gives an empty array, because ReDim with upper bound -1 creates zero elements. The
        ''' string length is meant to be a multiple of five.
        ''' </summary>
        Public Sub New(ByVal uAvVector As String)
            Dim vectCount As Integer = uAvVector.Length / 5
            ReDim AvList(vectCount - 1)
            For i As Integer = 0 To vectCount - 1
                AvList(i) = New AvItem(CInt(uAvVector.Substring(i * 5, 5)))
            Next
            Length = AvList.Length
        End Sub

        Public Function getValue(ByVal uIndex As Integer) As AvItem
            Return AvList(uIndex)
        End Function

        Public Sub setRow(ByVal uIndex As Integer, ByVal uRowIndex As Integer)
            AvList(uIndex).AvRow = uRowIndex
        End Sub
    End Class

    Friend Class kbaFilter
        Public fzaCode As String = ""
        Public hstCode As String = ""
        Public htCode As String = ""
        Public utvCode As String = ""
        Public utCode As String = ""
        Public avItems() As AvItem

        ''' <summary>
        ''' Only the equipment vector is parsed here; the other codes are stored as given, and
        ''' utvCode is an empty string when it is omitted.
        ''' </summary>
        Public Sub New(ByVal uFzaCode As String, ByVal uHstCode As String, ByVal uHtCode As String, ByVal uUtCode As String, ByVal uAvVector As String, Optional ByVal uUtvCode As String = "")
            fzaCode = uFzaCode : hstCode = uHstCode : htCode = uHtCode : utCode = uUtCode : utvCode = uUtvCode
            ' The equipment vector is cut into five-character chunks in the same way as in
            ' AvVector, and every AvItem keeps the default row -1.
            Dim vectCount As Integer = uAvVector.Length / 5
            ReDim avItems(vectCount - 1)

            For i As Integer = 0 To vectCount - 1
                avItems(i) = New AvItem(CInt(uAvVector.Substring(i * 5, 5)))
            Next
        End Sub
    End Class

    Friend Class HtFilterList
        Private _htFilterList As List(Of Haupttyp)

        Sub New()
            _htFilterList = New List(Of Haupttyp)
        End Sub

        Sub add(ByVal uHaupttyp As Haupttyp)
            _htFilterList.Add(uHaupttyp)
        End Sub

        ''' <summary>
        ''' Builds one parenthesised condition per main type, joins them with " or " and pads the
        ''' result with a space on each side. For example, prefix "t." with code pairs 1/2 and 3/4
        ''' gives " (t.fzaCode=1 and t.htCode=2) or (t.fzaCode=3 and t.htCode=4) ". An empty list
        ''' gives an empty string with no padding.
        ''' </summary>
        Public Function getFilterSql(ByVal uTablePrefix As String) As String
            Dim filterSql As String = ""
            For i As Integer = 0 To _htFilterList.Count - 1
                If filterSql <> "" Then
                    filterSql += " or "
                End If
                filterSql += "(" + uTablePrefix + "fzaCode=" + _htFilterList(i).getFzaCode + " and " + uTablePrefix + "htCode=" + _htFilterList(i).getHtCode + ")"
            Next

            If filterSql <> "" Then
                filterSql = " " + filterSql + " "
            End If

            Return filterSql
        End Function

        Function getFilter(ByVal uIndex As Integer, ByVal uDelimiter As String) As Haupttyp
            Return _htFilterList(uIndex)
        End Function

        ''' <summary>
        ''' Joins fzaCode and htCode with the delimiter, e.g. codes 1 and 2 with "/" give "1/2".
        ''' </summary>
        Public Function itemToString(ByVal uIndex As Integer, ByVal uDelimiter As String) As String
            Return _htFilterList(uIndex).getFzaCode + uDelimiter + _htFilterList(uIndex).getHtCode
        End Function

        ''' <summary>
        ''' Applies itemToString to every entry and joins the results with ", ", e.g. code pairs 1/2
        ''' and 3/4 with "/" give "1/2, 3/4".
        ''' </summary>
        Public Function GetFzaHtString(ByVal uDelimiter As String) As String
            Dim fzaHtAsString As String = ""

            For i As Integer = 0 To _htFilterList.Count - 1
                If fzaHtAsString <> "" Then
                    fzaHtAsString += ", "
                End If
                fzaHtAsString += itemToString(i, uDelimiter)
            Next
            Return fzaHtAsString
        End Function
    End Class

    ''' <summary>
    ''' Every field starts as the string "0" rather than empty, so an unset code reads as zero.
    ''' </summary>
    Friend Class vehicleObject
        Public fzaCode As String = "0"
        Public hstCode As String = "0"
        Public htCode As String = "0"
        Public motorAvCode As String = "0"
        Public karosserieAvCode As String = "0"
        Public av1Code As String = "0"
        Public av2Code As String = "0"
        Public lfnr As String = "0"

        Public Sub New()
        End Sub

    End Class
End Module

Public Class UpdateMessage
    Sub New(ByVal uUpdateType)
    End Sub
End Class
