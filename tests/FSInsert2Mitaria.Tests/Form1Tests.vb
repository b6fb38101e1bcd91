
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests

    <Fact>
    Public Sub StrFixLeng_CutsAndPadsToTheWidth()
        Dim f As Form1 = FSInsert2Mitaria.My.MyProject.Forms.Form1
        Assert.Equal("ABCD", f.strFixLeng("ABCDEF", 4))
        Assert.Equal("AB  ", f.strFixLeng(" AB ", 4))
    End Sub
End Class
