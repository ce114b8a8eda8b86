Imports System.IO

Public Class ResourceLoader

    Public Shared ReadOnly Property AppFolder() As String
        Get
            Return Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location())
        End Get
    End Property

    Public Shared Function FindLocalFile(ByVal Name As String) As String
        Dim di As DirectoryInfo = New DirectoryInfo(AppFolder())
        ' Name is a search pattern, so wildcards can match several files; only the first entry
        ' returned is used.
        Dim fi() As FileInfo = di.GetFiles(Name)
        If fi.Length > 0 Then
            Return fi(0).FullName
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function GetConfigFile(ByVal Name As String) As Xml.XmlDocument
        'This method will look for a file in the same folder as the application and then fall
        'back to the default configuration in the resources collection.
        Dim retValue As Xml.XmlDocument = New Xml.XmlDocument
        Dim ConfigFile As String = FindLocalFile(Name)
        If Not String.IsNullOrEmpty(ConfigFile) Then
            retValue.Load(ConfigFile)
            Return retValue
        Else
            Dim Str As Stream = GetResourceStream(Name)
            If Not Str Is Nothing Then
                retValue.Load(Str)
                Return retValue
            End If
        End If
        ' Reached only when neither a local file nor an embedded resource exists.
        Return Nothing
    End Function

    Public Shared Function GetResourceStream(ByVal Name As String) As System.IO.Stream
        ' Embedded resources are looked up by this class's namespace plus the name, e.g.
        ' "Settings.xml" becomes "CALTATEC.OBTELIN.Settings.xml". A missing resource returns Nothing.
        Dim FName As String = GetType(ResourceLoader).Namespace & "." & Name
        Return System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(FName)
    End Function

    Public Shared Function ResourceToFile(ByVal Name As String, Optional ByVal ResourceName As String = "") As String
        'This method will look for a file in the same folder as the application and then fall
        'back to the default resource.
        Dim LclName = FindLocalFile(Name)
        If Not String.IsNullOrEmpty(LclName) Then
            Return LclName
        Else
            ' The on-disk file name can differ from the embedded resource name; it defaults to the
            ' same name.
            If String.IsNullOrEmpty(ResourceName) Then ResourceName = Name
            Dim MyStream As IO.Stream = GetResourceStream(ResourceName)
            ' An empty string means no resource was found and no file was written.
            If MyStream Is Nothing Then Return String.Empty
            LclName = Path.Combine(Environment.CurrentDirectory, Name)

            Dim MyFI As New FileInfo(LclName)
            Dim MyBR As New BinaryReader(MyStream)
            Dim MyBW As New BinaryWriter(MyFI.OpenWrite())
            ' The whole resource is read in one call, so its length must fit in an Integer.
            MyBW.Write(MyBR.ReadBytes(CInt(MyStream.Length)))
            MyBW.Close()
            MyBR.Close()

            Return LclName
        End If
    End Function

    Public Shared Function GetResourceDocument(ByVal Name As String) As Xml.XmlDocument
        Dim Str As System.IO.Stream = ResourceLoader.GetResourceStream(Name)
        If Str Is Nothing Then Return Nothing
        Dim retValue As New Xml.XmlDocument
        retValue.Load(Str)
        Return retValue
    End Function

    Public Shared Function ResolveTemplateFile(ByVal Name As String) As String
        Dim Folder As String = ResourceLoader.GetTemplateFolder()
        ' An empty string here looks the same to callers as a template file that is missing.
        If String.IsNullOrEmpty(Folder) Then Return String.Empty

        Dim retValue As String = Path.Combine(Folder, Name)
        If File.Exists(retValue) Then Return retValue

        Return String.Empty
    End Function

    Public Shared Function GetTemplateFolder() As String
        'Going up from here, look for a folder named 'templates' This will be a lot of path branches, 
        'except that most people will have the install dir in thee big system path (i.e. N:\MyInstallFolder)
        'and looking in that location will be very fast.
        Dim retValue As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location())
        Dim di As DirectoryInfo = New DirectoryInfo(retValue)
        If di.Name = "Templates" Then Return di.FullName
        Dim DiskRoot As DirectoryInfo = di.Root
        Do While Not (di Is Nothing) AndAlso Not (di Is DiskRoot)
            ' Only direct children of each ancestor are checked, not deeper subfolders.
            Dim dia() As DirectoryInfo = di.GetDirectories("Templates")
            If dia.Length > 0 Then
                Return dia(0).FullName
            End If
            ' The parent of a root directory is Nothing, which ends the loop once the search has
            ' climbed past the top.
            di = di.Parent
        Loop
        Return String.Empty
    End Function

End Class
