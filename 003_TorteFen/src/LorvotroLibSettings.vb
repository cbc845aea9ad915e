' Keeps named settings in memory and persists them to an XML file. Entries live in a
' case-insensitive sorted dictionary; the constructor stores the path and loads at once. Each
' entry is an Item element under Settings, with Key, MyType (a category from GetTypeInfo), Type
' (assembly-qualified name) and Value attributes; collections, arrays and dictionaries write their
' elements as child Item elements one level deeper. Load rebuilds values through parameterless
' constructors and TypeDescriptor converters using the invariant culture, and Save reverses this.
' Failures are shown in message boxes, not thrown, so callers never see an exception.
Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' GICLIB
''' </summary>
Public Class LorvotroLibSettings
    Private _strPath As String = ""
    Private _objSl As SortedDictionary(Of String, Object) = Nothing
    Public Sub New(strPath As String)
        _strPath = strPath
        ' OrdinalIgnoreCase makes "Width" and "width" the same key, both in the indexer and in
        ' Load; two file items differing only in case fail on the second Add.
        _objSl = New SortedDictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ' A missing file leaves the store empty.
        Load()
    End Sub
    Public ReadOnly Property Path() As String
        Get
            Return _strPath
        End Get
    End Property
    Public Function ContainsKey(key As String) As Boolean
        Return _objSl.ContainsKey(key)
    End Function
    ''' <summary>
    ''' The getter has a side effect: a non-Nothing default is stored when the key is missing or
    ''' holds Nothing, so Save will write it. Example: on an empty store, Item("Size", 8) adds 8 and
    ''' returns 8; a later Item("Size", 10) returns 8.
    ''' </summary>
    Default Public Property Item(ByVal key As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Get
            If _objSl.ContainsKey(key) Then
                If _objSl(key) Is Nothing And defaultValue IsNot Nothing Then
                    _objSl(key) = defaultValue
                End If
                Return _objSl(key)
            Else
                If Not IsNothing(defaultValue) Then
                    _objSl.Add(key, defaultValue)
                End If
                Return defaultValue
            End If
        End Get
        Set(value As Object)
            If _objSl.ContainsKey(key) Then
                _objSl(key) = value
            Else
                _objSl.Add(key, value)
            End If
        End Set
    End Property
    Public Sub Load()
        Try
            ' A missing file leaves current entries untouched; otherwise everything is cleared
            ' first, so entries absent from the file disappear.
            If Not File.Exists(_strPath) Then Return
            _objSl.Clear()
            Dim strParent As String = ""
            Dim strMyTypeParent As String = ""
            Using reader As XmlReader = XmlReader.Create(_strPath)
                ' ReadToFollowing visits every Item element in document order whatever its
                ' nesting, so Depth is what separates top-level entries (1, directly under
                ' Settings) from their elements (2).
                While reader.ReadToFollowing("Item")
                    Dim strKey As String = reader.GetAttribute("Key")
                    Dim strMyType As String = reader.GetAttribute("MyType")
                    Dim strType As String = reader.GetAttribute("Type")
                    Dim strValue As String = reader.GetAttribute("Value")
                    Dim strDepth As String = reader.Depth
                    ' A depth-1 item becomes the parent for the depth-2 items that follow, so
                    ' children must come directly after their parent in the file.
                    If strDepth = 1 Then
                        strParent = strKey
                        strMyTypeParent = strMyType
                    End If
                    Try
                        ' An unresolved type name leaves objType Nothing, so the lines below throw
                        ' and the item ends in the per-item message.
                        Dim objType As Type = Type.GetType(strType)
                        Dim objValue As Object = Nothing
                        ' String has no parameterless constructor, Font is left as Nothing and an
                        ' array starts empty; every other type needs one, which gives a Collection
                        ' or Dictionary parent an empty instance to fill.
                        If objType Is GetType(String) Then
                            objValue = ""
                        ElseIf objType Is GetType(Font) Then
                        ElseIf objType.IsArray Then
                            objValue = Array.CreateInstance(objType.GetElementType(), 0)
                        Else
                            objValue = Activator.CreateInstance(objType)
                        End If
                        If strValue IsNot Nothing Then
                            ' A value in Point.ToString or Size.ToString form is reduced to plain
                            ' numbers before conversion, for example {X=10,Y=20} becomes 10,20.
                            If strMyType = "Point" AndAlso strValue.StartsWith("{X=", StringComparison.CurrentCultureIgnoreCase) Then
                                strValue = strValue.Replace("{", "").Replace("}", "").Replace("X=", "").Replace("Y=", "")
                            ElseIf strMyType = "Size" AndAlso strValue.StartsWith("{Width=", StringComparison.CurrentCultureIgnoreCase) Then
                                strValue = strValue.Replace("{", "").Replace("}", "").Replace("Width=", "").Replace("Height=", "")
                            End If
                            If objType Is GetType(String) Then
                                objValue = strValue
                            Else
                                ' Invariant conversion matches Save, so a Double written as 1.5
                                ' reads back the same under any user locale.
                                objValue = TypeDescriptor.GetConverter(objType).ConvertFromInvariantString(strValue)
                            End If
                        End If
                        ' Add throws on a duplicate key; the inner Catch reports it and reading
                        ' continues.
                        If strDepth = 1 Then
                            _objSl.Add(strKey, objValue)
                        Else
                            ' Children are added late-bound to the parent's stored object: a
                            ' Collection through Add(value), a Dictionary through Add(key, value)
                            ' with the child's Key.
                            If strMyTypeParent = "Collection" Then
                                _objSl(strParent).Add(objValue)
                            ElseIf strMyTypeParent = "Dictionary" Then
                                _objSl(strParent).Add(strKey, objValue)
                            ElseIf strMyTypeParent = "Array" OrElse strMyTypeParent = "Byte" Then
                                ' An array cannot grow, so each element read gives a copy one longer.
                                Dim objList As New ArrayList(CType(_objSl(strParent), ICollection)) : objList.Add(objValue)
                                _objSl(strParent) = objList.ToArray(_objSl(strParent).GetType().GetElementType())
                            End If
                        End If
                    Catch ex As Exception
                        ' A failing item shows its key, category, depth and value in the title and
                        ' is skipped; later items still load.
                        MsgBox(ex.ToString(), MsgBoxStyle.Critical, String.Format("Key={0}; MyType={1}; Depth={2}; Value={3}", NZ(strKey, ""), NZ(strMyType, ""), NZ(strDepth, 0), NZ(strValue, "")))
                    End Try
                End While
            End Using
        Catch ex As System.Exception
            ' A failure outside one item, such as malformed XML, stops the read; items already
            ' read stay loaded.
            MsgBox(ex.ToString(), MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the whole file from memory; entries holding Nothing are not written, so they are
    ''' gone after the next Load. The file is written only once the whole document is built, so a
    ''' value that fails leaves the file as it was.
    ''' </summary>
    Public Sub Save()
        Try
            Dim objSetting As New XmlWriterSettings()
            objSetting.Indent = True
            Dim objType As Type = Nothing
            Dim strString As String = ""
            ' The document is built in memory first so the file is only replaced once it is
            ' complete.
            Dim objStream As New MemoryStream()
            Using writer As XmlWriter = XmlWriter.Create(objStream, objSetting)
                writer.WriteStartDocument()
                writer.WriteStartElement("Settings")
                ' Entries come out in the dictionary's sorted, case-insensitive key order.
                For Each e In _objSl
                    If e.Value IsNot Nothing Then
                        Dim strMyTypeInfo As String = GetTypeInfo(e.Value.GetType())
                        writer.WriteStartElement("Item")
                        writer.WriteAttributeString("Key", e.Key)
                        writer.WriteAttributeString("MyType", strMyTypeInfo)
                        writer.WriteAttributeString("Type", e.Value.GetType().AssemblyQualifiedName)
                        ' An IEnumerable that is not an ICollection is written with neither value
                        ' nor children, so Load gives it back as a fresh empty instance.
                        If strMyTypeInfo = "Enumerable" Then
                        ElseIf strMyTypeInfo = "Collection" OrElse strMyTypeInfo = "Array" OrElse strMyTypeInfo = "Byte" Then
                            Dim objValue As Object
                            For Each objValue In CType(e.Value, ICollection)
                                writer.WriteStartElement("Item")
                                ' Collection and array children carry an empty key; Load ignores
                                ' child keys unless the parent is a Dictionary.
                                writer.WriteAttributeString("Key", "")
                                writer.WriteAttributeString("MyType", GetTypeInfo(objValue.GetType()))
                                writer.WriteAttributeString("Type", objValue.GetType().AssemblyQualifiedName)
                                objType = objValue.GetType()
                                If objType Is GetType(String) Then
                                    strString = CType(objValue, String)
                                Else
                                    strString = TypeDescriptor.GetConverter(objType).ConvertToInvariantString(objValue)
                                End If
                                writer.WriteAttributeString("Value", strString)
                                writer.WriteEndElement()
                            Next
                        ElseIf strMyTypeInfo = "Dictionary" Then
                            Dim objEnumerator As IEnumerator
                            Dim objEntry As Object
                            ' Each entry's key becomes the child's Key attribute, which Load
                            ' passes back to the parent's Add.
                            objEnumerator = CType(e.Value, IDictionary).GetEnumerator()
                            While objEnumerator.MoveNext()
                                objEntry = objEnumerator.Current
                                writer.WriteStartElement("Item")
                                writer.WriteAttributeString("Key", objEntry.Key)
                                writer.WriteAttributeString("MyType", GetTypeInfo(objEntry.Value.GetType()))
                                writer.WriteAttributeString("Type", objEntry.Value.GetType().AssemblyQualifiedName)
                                objType = objEntry.Value.GetType()
                                If objType Is GetType(String) Then
                                    strString = CType(objEntry.Value, String)
                                Else
                                    strString = TypeDescriptor.GetConverter(objType).ConvertToInvariantString(objEntry.Value)
                                End If
                                writer.WriteAttributeString("Value", strString)
                                writer.WriteEndElement()
                            End While
                        Else
                            ' Scalars, including Enum, Point, Size and any type GetTypeInfo leaves
                            ' uncategorised, are written as one converted Value attribute.
                            Dim objValue As Object = e.Value
                            objType = objValue.GetType()
                            If objType Is GetType(String) Then
                                strString = CType(objValue, String)
                            Else
                                strString = TypeDescriptor.GetConverter(objType).ConvertToInvariantString(objValue)
                            End If
                            writer.WriteAttributeString("Value", strString)
                        End If
                        writer.WriteEndElement()
                    End If
                Next e
                writer.WriteEndElement()
                writer.WriteEndDocument()
            End Using
            ' The bytes are taken only after the Using block has closed the writer, so the
            ' document is complete.
            File.WriteAllBytes(_strPath, objStream.ToArray())
        Catch ex As System.Exception
            MsgBox(ex.ToString(), MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Categories are checked most specific first: String is "String" though it is enumerable,
    ''' Byte() is "Byte" before the array check, Integer() is "Array", List(Of String) is
    ''' "Collection" and Hashtable is "Dictionary"; Boolean gets "", which Save and Load treat as a
    ''' scalar.
    ''' </summary>
    Private Function GetTypeInfo(type As Type) As String
        Dim strInfo As String = ""
        strInfo = IsSimple(type)
        If strInfo.Length = 0 Then
            If IsArray(type) Then
                strInfo = "Array"
            ElseIf IsEnumerable(type) Then
                strInfo = "Enumerable"
                If IsCollection(type) Then
                    strInfo = "Collection"
                    If IsDictionary(type) Then
                        strInfo = "Dictionary"
                    End If
                End If
            End If
        End If
        Return strInfo
    End Function
    ''' <summary>
    ''' Returns the category name for a recognised scalar type, or an empty string, which tells
    ''' GetTypeInfo to go on to the container checks.
    ''' </summary>
    Private Function IsSimple(ByVal type As Type) As String
        If type Is GetType(String) Then
            Return "String"
        ElseIf type Is GetType(DateTime) Then
            Return "DateTime"
        ElseIf type Is GetType(TimeSpan) Then
            Return "TimeSpan"
        ElseIf type Is GetType(Integer) Then
            Return "Integer"
        ElseIf type Is GetType(Long) Then
            Return "Long"
        ElseIf type Is GetType(Double) Then
            Return "Double"
        ElseIf type Is GetType(Single) Then
            Return "Single"
        ElseIf type Is GetType(Guid) Then
            Return "Guid"
        ElseIf type.IsEnum Then
            Return "Enum"
        ElseIf type Is GetType(Point) Then
            Return "Point"
        ElseIf type Is GetType(Size) Then
            Return "Size"
        ElseIf type Is GetType(Byte()) Then
            Return "Byte"
        Else
            Return ""
        End If
    End Function
    Private Function IsEnumerable(ByVal type As Type) As Boolean
        Return GetType(System.Collections.IEnumerable).IsAssignableFrom(type)
    End Function
    Private Function IsCollection(ByVal type As Type) As Boolean
        Return GetType(System.Collections.ICollection).IsAssignableFrom(type)
    End Function
    Private Function IsDictionary(ByVal type As Type) As Boolean
        Return GetType(System.Collections.IDictionary).IsAssignableFrom(type)
    End Function
    Private Function IsArray(ByVal type As Type) As Boolean
        Return type.IsArray
    End Function
    ''' <summary>
    ''' A Nothing type gives Nothing; a constructor failure is rethrown unchanged.
    ''' </summary>
    Private Function CreateInstance(type As Type) As Object
        If type Is Nothing Then
            Return Nothing
        End If
        Try
            Return Activator.CreateInstance(type)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the default for Nothing or DBNull, otherwise the value itself; Load uses it so the
    ''' error title shows "" or 0 instead of failing on a missing attribute.
    ''' </summary>
    Public Shared Function NZ(ByVal Value As Object, ByVal DefaultValue As Object) As Object
        If IsNothing(Value) Then
            Return DefaultValue
        ElseIf IsDBNull(Value) Then
            Return DefaultValue
        Else
            Return Value
        End If
    End Function
End Class
