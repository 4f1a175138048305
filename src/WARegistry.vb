Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

''' <summary>
''' The trial and registration store. A name such as "CD-Ejector" or "WA\\CD-Ejector" is the key
''' Software\\name under HKEY_LOCAL_MACHINE; a pair ("WA", "CD-Ejector") is "WA\\CD-Ejector", and
''' Nothing as the first of a pair leaves it out. Paths are spelt with doubled backslashes, as the
''' forms spell them, so that each key has one spelling. Values are kept encrypted, and the permanent
''' key's trial values are also kept in the trial file at XML_File, one encrypted line of xmlDoc.
''' </summary>
Public Module WARegistry
    Public XML_File As String
    Public xmlDoc As New XmlDocument
    ' The values carried from the permanent key to the product key: t1 the trial start, t2 the
    ' trial period in days, t3 the days used and t4 "registered" or "expired".
    Public regVal() As String = {"t1", "t2", "t3", "t4"}
    ' The trial values that the trial file holds beside the permanent key.
    Private ReadOnly fileVal() As String = {"t1", "t2"}
    Private ReadOnly cipher As New TripleDESCryptoServiceProvider With {.Key = Encoding.ASCII.GetBytes("CD-Ejector trial store!!"), .IV = Encoding.ASCII.GetBytes("WA-store")}

    Public Function Encrypt(ByVal text As String) As String
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        Return Convert.ToBase64String(cipher.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
    End Function

    Public Function Decrypt(ByVal text As String) As String
        If text Is Nothing Then Return Nothing
        Dim data() As Byte = Convert.FromBase64String(text)
        Return Encoding.UTF8.GetString(cipher.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
    End Function

    Private Function pair(ByVal parent As String, ByVal name As String) As String
        If parent Is Nothing Then Return name
        Return parent & "\\" & name
    End Function

    Public Sub CreateRegistryKey(ByVal name As String)
        Registry.LocalMachine.CreateSubKey("Software\\" & name).Close()
    End Sub

    Public Function IsRegistryCreated(ByVal name As String) As Boolean
        Return Registry.LocalMachine.OpenSubKey("Software\\" & name) IsNot Nothing
    End Function

    Public Sub DeleteRegistry(ByVal name As String)
        Registry.LocalMachine.DeleteSubKeyTree("Software\\" & name, False)
    End Sub

    Public Function getKeyValue(ByVal name As String, ByVal valueName As String) As Object
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\\" & name)
        If key Is Nothing Then Return Nothing
        Return key.GetValue(valueName)
    End Function

    Public Sub setKeyValue(ByVal name As String, ByVal valueName As String, ByVal value As Object)
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\\" & name)
        If value Is Nothing Then
            key.DeleteValue(valueName, False)
        Else
            key.SetValue(valueName, value)
        End If
    End Sub

    Public Sub CreateExpirySetting(ByVal name As String, ByVal start As Date, ByVal days As Integer)
        setKeyValue(name, "t1", Encrypt(CStr(start)))
        setKeyValue(name, "t2", Encrypt(CStr(days)))
    End Sub

    Public Sub CreatePermanentKey(ByVal parent As String, ByVal name As String, ByVal file As String)
        CreateRegistryKey(pair(parent, name))
        xmlDoc.LoadXml("<" & parent & "/>")
        IO.File.WriteAllText(file, Encrypt(xmlDoc.OuterXml))
    End Sub

    Public Function IsPermanentKeyCreated(ByVal parent As String, ByVal name As String) As Boolean
        Return IsRegistryCreated(pair(parent, name))
    End Function

    Public Sub CreatePermanentSetting(ByVal parent As String, ByVal name As String, ByVal start As Date, ByVal days As Integer)
        Dim key As String = pair(parent, name)
        CreateExpirySetting(key, start, days)
        For Each v As String In fileVal
            addNewNode(v, getKeyValue(key, v))
        Next
    End Sub

    Public Sub addNewNode(ByVal name As String, ByVal value As String)
        Dim node As XmlElement = xmlDoc.DocumentElement(name)
        If node Is Nothing Then node = xmlDoc.DocumentElement.AppendChild(xmlDoc.CreateElement(name))
        node.InnerText = value
        IO.File.WriteAllText(XML_File, Encrypt(xmlDoc.OuterXml))
    End Sub

    ''' <summary>
    ''' Whether the trial file still holds the key's trial values.
    ''' </summary>
    Public Function compareFileValues(ByVal name As String) As Boolean
        If xmlDoc.DocumentElement Is Nothing Then Return False
        For Each v As String In fileVal
            Dim node As XmlElement = xmlDoc.DocumentElement(v)
            If node Is Nothing OrElse node.InnerText <> getKeyValue(name, v) Then Return False
        Next
        Return True
    End Function

    Public Function compareRegValues(ByVal name As String, ByVal otherName As String) As Boolean
        For Each v As String In regVal
            If Not Object.Equals(getKeyValue(name, v), getKeyValue(otherName, v)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' The current day of the trial, 1 on its first day, while the period lasts; 0 or less once
    ''' it is over, when the clock is before its start, or when the key is marked expired.
    ''' </summary>
    Public Function ExpiryPeriod(ByVal parent As String, ByVal name As String) As Integer
        Dim key As String = pair(parent, name)
        Dim start As String = Decrypt(getKeyValue(key, "t1"))
        If start Is Nothing OrElse Decrypt(getKeyValue(key, "t4")) = "expired" Then Return 0
        Dim elapsed As Integer = Now.Date.Subtract(CDate(start)).Days
        Dim days As Integer = CInt(Decrypt(getKeyValue(key, "t2")))
        If elapsed < days Then Return elapsed + 1
        Return days - elapsed
    End Function

    Public Function getNoOfDaysUsed(ByVal parent As String, ByVal name As String) As Integer
        Dim used As String = Decrypt(getKeyValue(pair(parent, name), "t3"))
        If used Is Nothing Then Return 0
        Return CInt(used)
    End Function

    Public Sub setNoOfDaysUsed(ByVal parent As String, ByVal name As String, ByVal count As Integer)
        setKeyValue(pair(parent, name), "t3", Encrypt(CStr(count)))
    End Sub

    Public Sub Expired(ByVal name As String)
        setKeyValue(name, "t4", Encrypt("expired"))
    End Sub

    Public Sub RegisterProduct(ByVal name As String)
        setKeyValue(name, "t4", Encrypt("registered"))
    End Sub

    Public Function IsRegistered(ByVal name As String) As Boolean
        Return Decrypt(getKeyValue(name, "t4")) = "registered"
    End Function

    ''' <summary>
    ''' This installation's key, made from the machine and the trial start, or Nothing before the
    ''' trial has started.
    ''' </summary>
    Public Function GetRegistrationKey(ByVal parent As String, ByVal name As String) As String
        Dim start As String = getKeyValue(pair(parent, name), "t1")
        If start Is Nothing Then Return Nothing
        Return BitConverter.ToString(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(Environment.MachineName & start)), 0, 10)
    End Function

    ''' <summary>
    ''' The five characters that an unlock code for this installation's key ends with.
    ''' </summary>
    Public Function GetUnlockCode(ByVal name As String) As String
        Dim regKey As String = GetRegistrationKey(Nothing, name)
        If regKey Is Nothing Then Return Nothing
        Return BitConverter.ToString(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes("unlock " & regKey))).Replace("-", "").Substring(0, 5)
    End Function
End Module
