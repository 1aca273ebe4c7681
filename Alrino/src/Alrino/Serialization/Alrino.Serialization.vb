' Converts objects to strings and back in four formats: JSON and data-contract XML through the
' DataContract serializers, XmlSerializer XML, BinaryFormatter bytes carried as Base64, and images
' carried as Base64 JPEG. Each writing method serializes into a MemoryStream, rewinds it to
' position 0 and copies its bytes out. Each reading method puts the string's bytes into a fresh
' stream, rewinds it and reads from it. A pair only round-trips when both ends use the same format
' and target type. The ignore-list XML path keeps its serializers in a shared, locked dictionary.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Json
Imports System.Xml
Imports System.Xml.Serialization


Namespace Alrino.Serialization
Public Class Serialization
    ''' <summary>
    ''' Json序列化
    ''' </summary>
    Public Shared Function JsonSerialization(VObject As Object) As String
        ' DataContractJsonSerializer writes UTF-8 bytes, which is why the buffer is later decoded
        ' with UTF8. It uses the runtime type of VObject, so a Nothing argument throws here.
        Dim object_serialization As New System.Runtime.Serialization.Json.DataContractJsonSerializer(VObject.GetType())
        Dim stream_serialization As New MemoryStream()
        object_serialization.WriteObject(stream_serialization, VObject)
        ' WriteObject leaves the position at the end of the stream; without this rewind, Read
        ' would copy nothing and the buffer would stay all zeros.
        stream_serialization.Position = 0
        ' VB array bounds are upper indices, so Length - 1 gives exactly Length bytes; for
        ' example, a 42-byte stream yields New Byte(41).
        Dim array_serialization As Byte() = New Byte(stream_serialization.Length - 1) {}
        stream_serialization.Read(array_serialization, 0, stream_serialization.Length)
        JsonSerialization = Encoding.UTF8.GetString(array_serialization)
        stream_serialization.Close()
    End Function
    ''' <summary>
    ''' Json反序列化
    ''' </summary>
    Public Shared Function JsonDeSerialization(Context As String, VObject As Type) As Object
        JsonDeSerialization = Nothing
        Dim object_serialization As New DataContractJsonSerializer(VObject)
        Dim stream_serialization As New MemoryStream()
        Dim byteDeserialization() As Byte
        ' UTF-8 here matches the encoding JsonSerialization used to produce the text.
        byteDeserialization = Encoding.UTF8.GetBytes(Context)
        stream_serialization.Write(byteDeserialization, 0, byteDeserialization.Length)
        stream_serialization.Position = 0
        ' The result comes back typed as Object, so callers cast it to the Type they passed in;
        ' text that does not fit that contract makes ReadObject throw.
        Dim result_serialization = object_serialization.ReadObject(stream_serialization)
        stream_serialization.Close()
        Return result_serialization
    End Function
    ''' <summary>
    ''' 二进制序列化
    ''' </summary>
    Public Shared Function BinarySerialization(Vobject As Object) As String
        ' Every object in the graph must be marked serializable, or Serialize throws.
        Dim BinaryObjectSerializer As New BinaryFormatter()
        Dim stream As New MemoryStream()
        BinaryObjectSerializer.Serialize(stream, Vobject)
        stream.Position = 0
        Dim array_serialization As Byte() = New Byte(stream.Length - 1) {}
        stream.Read(array_serialization, 0, stream.Length)
        ' Base64 turns arbitrary bytes into text; BinaryDeSerialization reverses this with
        ' FromBase64String.
        Return System.Convert.ToBase64String(array_serialization)
    End Function

    ''' <summary>
    ''' 二进制反序列化
    ''' </summary>
    Public Shared Function BinaryDeSerialization(VContent As String) As Object
        BinaryDeSerialization = Nothing
        Dim BinaryObjectDeSerializer As New BinaryFormatter()
        BinaryObjectDeSerializer.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Full
        BinaryObjectDeSerializer.FilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full
        ' The binder replaces the formatter's own type lookup, so only the types it resolves can
        ' be built from the stream.
        BinaryObjectDeSerializer.Binder = New UBinder()
        Dim stream As New MemoryStream()
        ' Text that is not valid Base64 throws FormatException before any deserialization starts.
        Dim array_serialization As Byte() = System.Convert.FromBase64String(VContent)
        stream.Write(array_serialization, 0, array_serialization.Length)
        stream.Position = 0
        Dim obj = BinaryObjectDeSerializer.Deserialize(stream)
        Return obj
    End Function
    ''' <summary>
    ''' Resolves each type name only inside the executing assembly and ignores the assembly name
    ''' recorded in the stream; a name not found there throws SerializationException, so a graph
    ''' containing types from other assemblies fails to deserialize.
    ''' </summary>
    Public Class UBinder
        Inherits SerializationBinder
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim BoundType As Type
            Dim CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' Assembly.GetType with a full type name searches only this assembly and returns
            ' Nothing when the type is absent, which the check below turns into an error.
            BoundType = CurrentAssembly.[GetType](typeName)
            If BoundType Is Nothing Then
                Throw New SerializationException("Type '" & typeName & "' is not supported for deserialization.")
            End If
            Return BoundType
        End Function
    End Class

    ''' <summary>
    ''' Shared by all callers and threads and keyed by type name plus ignore list; nothing removes
    ''' entries, so each distinct key keeps its serializer for the life of the process.
    ''' </summary>
    Private Shared ReadOnly IgnoreSerializers As New Dictionary(Of String, XmlSerializer)
    ''' <summary>
    ''' Xml序列化，忽略指定的元素
    ''' </summary>
    ''' <param name="VObject">要序列化的对象</param>
    ''' <param name="Vlist">要忽略的元素名称</param>
    ''' <returns>转换后的字符串</returns>
    Public Shared Function XmlSerialization(VObject As Object, Vlist As List(Of String)) As String
        Dim xa As New XmlAttributeOverrides()
        ' Each name is treated as a member of VObject's type, and XmlIgnore drops it from the
        ' output; for example, the list {"Id"} leaves the Id element out.
        For Each fi As String In Vlist
            Dim xaTwo As New XmlAttributes()
            xaTwo.XmlIgnore = True
            Dim xml As New XmlElementAttribute(fi)
            xaTwo.XmlElements.Add(xml)
            xa.Add(VObject.[GetType](), fi, xaTwo)
        Next
        ' A serializer made with overrides is not cached by XmlSerializer itself, so one is kept for
        ' each type and ignore list.
        Dim vxmlSerialization As XmlSerializer = Nothing ' 序列化程序只序列化公共值
        ' Order matters: {"A","B"} gives the key "<type>|A|B" while {"B","A"} gives "<type>|B|A",
        ' so the same set in another order builds and stores a second serializer. An empty list
        ' yields "<type>|".
        Dim vkey As String = VObject.[GetType]().AssemblyQualifiedName & "|" & String.Join("|", Vlist)
        ' The lock stops concurrent callers from corrupting the Dictionary or adding the same key
        ' twice, which would make Add throw.
        SyncLock IgnoreSerializers
            If Not IgnoreSerializers.TryGetValue(vkey, vxmlSerialization) Then
                vxmlSerialization = New XmlSerializer(VObject.[GetType](), xa)
                IgnoreSerializers.Add(vkey, vxmlSerialization)
            End If
        End SyncLock
        Dim vmemoryStream As New MemoryStream() ' 内存对象
        vxmlSerialization.Serialize(vmemoryStream, VObject)
        vmemoryStream.Position = 0 ' 设置流的位置
        Dim vByte As Byte() = New Byte(vmemoryStream.Length - 1) {}
        vmemoryStream.Read(vByte, 0, vByte.Length)
        Dim vstring As String = System.Text.Encoding.UTF8.GetString(vByte)
        Return vstring
    End Function
    ''' <summary>
    ''' Follows the same output path as the ignore-list overload but builds a plain XmlSerializer on
    ''' each call; for the type-only constructor, XmlSerializer reuses its generated code itself.
    ''' </summary>
    Public Shared Function XmlSerialization(VObject As Object) As String
        Dim vxmlSerialization As New XmlSerializer(VObject.[GetType]()) ' 序列化程序只序列化公共值
        Dim vmemoryStream As New MemoryStream() ' 内存对象
        vxmlSerialization.Serialize(vmemoryStream, VObject)
        vmemoryStream.Position = 0 ' 设置流的位置
        Dim vByte As Byte() = New Byte(vmemoryStream.Length - 1) {}
        vmemoryStream.Read(vByte, 0, vByte.Length)
        Dim vstring As String = System.Text.Encoding.UTF8.GetString(vByte)
        Return vstring
    End Function
    ''' <summary>
    ''' xml反序列化
    ''' </summary>
    ''' <param name="VContent">要反序列化的Xml字符串</param>
    Public Shared Function XmlDeSerialization(VContent As String, VType As Type) As Object
        ' VType must match the root element that XmlSerialization wrote for the same type, or
        ' Deserialize throws InvalidOperationException.
        Dim vxmlSerialization As New XmlSerializer(VType)
        Dim vByte As Byte()
        vByte = Encoding.UTF8.GetBytes(VContent)
        ' 内存对象
        Dim vmemoryStream As New MemoryStream()
        vmemoryStream.Write(vByte, 0, vByte.Length)
        vmemoryStream.Position = 0
        ' 设置流的位置
        Dim obj As Object = vxmlSerialization.Deserialize(vmemoryStream)
        ' 内存流反序列化
        Return obj
    End Function
    ''' <summary>
    ''' 数据序列化
    ''' </summary>
    Public Shared Function DataSerialization(VObject As Object) As String
        ' DataContractSerializer writes XML in UTF-8 by default, so decoding with UTF8 here
        ' matches the GetBytes call in DataDeSerialization.
        Dim object_serialization As New DataContractSerializer(VObject.[GetType]())
        Dim stream_serialization As New MemoryStream()
        object_serialization.WriteObject(stream_serialization, VObject)
        stream_serialization.Position = 0
        Dim array_serialization As Byte() = New Byte(stream_serialization.Length - 1) {}
        stream_serialization.Read(array_serialization, 0, array_serialization.Length)
        Return Encoding.UTF8.GetString(array_serialization)
    End Function
    ''' <summary>
    '''  数据反序列化
    ''' </summary>
    Public Shared Function DataDeSerialization(VContent As String, VType As Type) As Object
        Dim object_serialization As New DataContractSerializer(VType)
        Dim byteDeserialization() As Byte
        byteDeserialization = Encoding.UTF8.GetBytes(VContent)
        Dim stream_serialization As New MemoryStream()
        stream_serialization.Write(byteDeserialization, 0, byteDeserialization.Length)
        stream_serialization.Position = 0
        ' VType must equal the type used on the writing side, because the root element name and
        ' namespace are checked against that contract.
        Dim result_serialization = object_serialization.ReadObject(stream_serialization)
        Return result_serialization
    End Function
    ''' <summary>
    ''' 序列化图片
    ''' </summary>
    Public Shared Function ImageSerialization(Vimage As System.Drawing.Image) As String
        Dim bytes As New MemoryStream()
        ' Whatever the source format, the stored bytes are JPEG, so the round-trip is lossy and
        ' drops any transparency.
        Vimage.Save(bytes, System.Drawing.Imaging.ImageFormat.Jpeg)
        bytes.Position = 0
        Dim array_serialization As Byte() = New Byte(bytes.Length - 1) {}
        bytes.Read(array_serialization, 0, bytes.Length)
        Return Convert.ToBase64String(array_serialization)
    End Function
    ''' <summary>
    ''' 反序列化图片
    ''' </summary>
    Public Shared Function ImageDeSerialization(Vimage As String) As System.Drawing.Image
        Dim array_serialization As Byte() = Convert.FromBase64String(Vimage)
        Dim stream_serialization As New MemoryStream()
        stream_serialization.Write(array_serialization, 0, array_serialization.Length)
        stream_serialization.Position = 0
        ' The stream is left open because GDI+ reads from it for the whole lifetime of the image;
        ' closing it would break later use of the returned Image.
        Return System.Drawing.Image.FromStream(stream_serialization)
    End Function
End Class
End Namespace
