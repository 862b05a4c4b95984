Public Class BSAPITests

    <Fact>
    Public Sub AValueWrittenReadsBack_AndAMissingKeyOrSectionGivesTheDefault()
        Dim ini As String = IO.Path.GetTempFileName()
        IO.File.Delete(ini)
        Assert.Equal(9, BSAPI.ReadIntFromINI("Main", "count", 9, ini))
        BSAPI.WriteINI("Main", "count", "1", ini)
        BSAPI.WriteINI("Other", "count", "7", ini)
        BSAPI.WriteINI("Main", "count", "2", ini)
        BSAPI.WriteINI("Main", "next", "3", ini)
        Assert.Equal(2, BSAPI.ReadIntFromINI("Main", "count", 0, ini))
        Assert.Equal(7, BSAPI.ReadIntFromINI("Other", "count", 0, ini))
        Assert.Equal(3, BSAPI.ReadIntFromINI("Main", "next", 0, ini))
        Assert.Equal(5, BSAPI.ReadIntFromINI("Main", "missing", 5, ini))
        Assert.Equal(5, BSAPI.ReadIntFromINI("Third", "count", 5, ini))
        IO.File.Delete(ini)
    End Sub

End Class
