Imports System.Xml

''' <summary>
''' The trial store and RegForm.registered(), in this process's own registry and WINDIR, each test
''' beginning on a machine where CD-Ejector never ran.
''' </summary>
Public Class TrialTests
    ''' <summary>
    ''' Permanent is spelt the way pair("WA", "CD-Ejector") builds it, so calls that take a name and
    ''' calls that take a pair reach the same key.
    ''' </summary>
    Private Const Product As String = "CD-Ejector", Permanent As String = "WA\\CD-Ejector"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts with both keys and the trial
    ''' file removed.
    ''' </summary>
    Public Sub New()
        Dim regForm As New RegForm
        WARegistry.DeleteRegistry(Product)
        WARegistry.DeleteRegistry(Permanent)
        File.Delete(WARegistry.XML_File)
    End Sub

    ''' <summary>A start of the program as far as its trial check, in a new process.</summary>
    Private Function startProgram() As RegForm
        ' xmlDoc is shared module state. A fresh document makes each start read the trial file as
        ' a new process would.
        WARegistry.xmlDoc = New XmlDocument
        Dim regForm As New RegForm
        regForm.registered()
        Return regForm
    End Function

    ''' <summary>
    ''' Find searches nested controls, since the label may sit inside a container.
    ''' </summary>
    Private Function message(ByVal regForm As RegForm) As String
        Return regForm.Controls.Find("lblMessage", True)(0).Text
    End Function

    ''' <summary>
    ''' Decrypt passes Nothing through, so a missing value comes back as Nothing.
    ''' </summary>
    Private Function value(ByVal key As String, ByVal name As String) As String
        Return WARegistry.Decrypt(WARegistry.getKeyValue(key, name))
    End Function

    <Fact>
    Public Sub AFirstRunHasNothingToRead()
        ' ExpiryPeriod and getNoOfDaysUsed return 0 when their values are missing. GetUnlockCode
        ' is Nothing because GetRegistrationKey finds no t1.
        Assert.False(WARegistry.IsRegistryCreated(Product))
        Assert.False(WARegistry.IsPermanentKeyCreated("WA", Product))
        Assert.False(WARegistry.IsRegistered(Product))
        Assert.Equal(0, WARegistry.ExpiryPeriod("WA", Product))
        Assert.Equal(0, WARegistry.getNoOfDaysUsed("WA", Product))
        Assert.Null(WARegistry.getKeyValue(Product, "t1"))
        Assert.Null(WARegistry.GetRegistrationKey("WA", Product))
        Assert.Null(WARegistry.GetUnlockCode(Product))
    End Sub

    <Fact>
    Public Sub EncryptionIsReversibleAndTheSameEachTime()
        Dim text As String = "C:\Program Files\CD-Ejector\CD-Ejector.exe"
        Assert.NotEqual(text, WARegistry.Encrypt(text))
        Assert.Equal(WARegistry.Encrypt(text), WARegistry.Encrypt(text))
        Assert.Equal(text, WARegistry.Decrypt(WARegistry.Encrypt(text)))
    End Sub

    <Fact>
    Public Sub TheDayCountRunsFromOneToThirtyThenEnds()
        ' Pairs of (days back, expected day): 29 back gives day 30. At 30 back the result is 30 -
        ' 30 = 0, and at 31 it is -1. A start one day ahead gives elapsed -1, which is less than
        ' 30, so it returns -1 + 1 = 0.
        For Each day As Tuple(Of Integer, Integer) In {Tuple.Create(0, 1), Tuple.Create(29, 30), Tuple.Create(30, 0), Tuple.Create(31, -1), Tuple.Create(-1, 0)}
            WARegistry.CreateExpirySetting(Permanent, Now.Date.AddDays(-day.Item1), 30)
            Assert.Equal(day.Item2, WARegistry.ExpiryPeriod("WA", Product))
        Next
        ' An "expired" t4 forces 0 even on day 1.
        WARegistry.CreateExpirySetting(Permanent, Now.Date, 30)
        WARegistry.Expired(Permanent)
        Assert.Equal(0, WARegistry.ExpiryPeriod("WA", Product))
    End Sub

    <Fact>
    Public Sub TheFirstStartCreatesBothKeysAndTheTrialFile()
        Dim regForm As RegForm = startProgram()
        Assert.False(regForm.productExpired)
        Assert.Equal("This is day 1 of 30 days evaluation period", message(regForm))
        For Each key As String In {Product, Permanent}
            Assert.EndsWith("\CD-Ejector.exe", value(key, "InstallPath"))
            Assert.Equal("1", WARegistry.getKeyValue(key, "enable"))
            Assert.Equal("0", WARegistry.getKeyValue(key, "status"))
            Assert.Equal(Now.Date, CDate(value(key, "t1")))
        Next
        Assert.True(File.Exists(WARegistry.XML_File))
    End Sub

    <Fact>
    Public Sub ASecondStartTheSameDayIsStillDayOne()
        startProgram()
        Dim regForm As RegForm = startProgram()
        Assert.False(regForm.productExpired)
        Assert.Equal("This is day 1 of 30 days evaluation period", message(regForm))
    End Sub

    ''' <summary>
    ''' compareRegValues checks only t1–t4 and the file holds only t1 and t2, so changing status and
    ''' enable must not end the trial.
    ''' </summary>
    <Fact>
    Public Sub AChangeOfPreferencesKeepsTheTrial()
        startProgram()
        For Each key As String In {Product, Permanent}
            WARegistry.setKeyValue(key, "status", "1")
            WARegistry.setKeyValue(key, "enable", "0")
        Next
        Assert.Equal("This is day 1 of 30 days evaluation period", message(startProgram()))
    End Sub

    <Fact>
    Public Sub AChangedTrialFileExpiresBothKeys()
        startProgram()
        ' addNewNode rewrites t1 in the trial file to a date 5 days ahead, so compareFileValues no
        ' longer agrees with the permanent key.
        WARegistry.addNewNode("t1", WARegistry.Encrypt(CStr(Now.Date.AddDays(5))))
        Dim regForm As RegForm = startProgram()
        Assert.True(regForm.productExpired)
        Assert.Equal(" Your 30 days evaluation period has expired.", message(regForm))
        Assert.Equal("expired", value(Product, "t4"))
        Assert.Equal("expired", value(Permanent, "t4"))
    End Sub

    <Fact>
    Public Sub AClockSetBackBelowTheDaysUsedExpires()
        ' The trial is 10 days in, a start takes place, and then the start is moved to 4 days
        ' back. The day count falls below what the earlier start saw, and the next start expires.
        startedDaysBack(10)
        startProgram()
        startedDaysBack(4)
        Assert.True(startProgram().productExpired)
    End Sub

    <Fact>
    Public Sub ADeletedProductKeyIsRebuiltWithTheOriginalStart()
        ' The rebuilt product key takes its t1 from the permanent key. Ten days back gives elapsed
        ' 10, which is day 11.
        startedDaysBack(10)
        WARegistry.DeleteRegistry(Product)
        Assert.Equal("This is day 11 of 30 days evaluation period", message(startProgram()))
        Assert.Equal(Now.Date.AddDays(-10), CDate(value(Product, "t1")))
        Assert.Equal("1", WARegistry.getKeyValue(Product, "enable"))
    End Sub

    <Fact>
    Public Sub AProductKeyThatDisagreesTakesThePermanentValues()
        startedDaysBack(10)
        ' The product key's start is overwritten with today. The permanent key's 10-days-back
        ' start wins, so the day is still 11.
        WARegistry.CreateExpirySetting(Product, Now.Date, 30)
        Assert.Equal("This is day 11 of 30 days evaluation period", message(startProgram()))
        Assert.Equal(Now.Date.AddDays(-10), CDate(value(Product, "t1")))
    End Sub

    <Fact>
    Public Sub ADeletedTrialFileIsRebuiltFromTheProductKey()
        startedDaysBack(10)
        ' The file is rebuilt on the first start, and the second start must accept the rebuilt
        ' file as matching.
        File.Delete(WARegistry.XML_File)
        Assert.Equal("This is day 11 of 30 days evaluation period", message(startProgram()))
        Assert.True(File.Exists(WARegistry.XML_File))
        Assert.Equal("This is day 11 of 30 days evaluation period", message(startProgram()))
    End Sub
End Class
