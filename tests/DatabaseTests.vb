Imports System.Data.SqlClient

' SmallClassID, UpDateUserInfo and the procedures they rest on, in-process through the SQL Server stand-in.
Public Class DatabaseTests
    Private ReadOnly db As New EduRes
    Private ReadOnly ops As New OtherOperation

    Friend Shared Function Unique(ByVal prefix As String) As String
        ' The prefix plus the first 8 hex digits of a new GUID ("N" has no hyphens), so names from
        ' earlier runs left in the database do not clash.
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Sub Register(ByVal name As String, ByVal password As String)
        Using con As New SqlConnection(db.getconstr())
            con.Open()
            Dim cmd As New SqlCommand("SH_RegisterUsers", con)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.AddWithValue("@userName", name)
            cmd.Parameters.AddWithValue("@userPsw", password)
            ' The procedure is called directly rather than through the site, and it must report
            ' exactly one row affected.
            Assert.Equal(1, cmd.ExecuteNonQuery())
        End Using
    End Sub

    <Fact>
    Public Sub UpDateUserInfoChangesPasswordOnlyWhenOldOneMatches()
        Dim name As String = Unique("user")
        Register(name, "old")
        ' A wrong old password gives False and leaves the password as it was, which the login with
        ' "old" below would show if it did not.
        Assert.False(db.UpDateUserInfo(name, "wrong", "new"))
        Assert.True(db.UpDateUserInfo(name, "old", "new"))
        Assert.True(db.Login("SH_loginUser", name, "new") > 0)
        Assert.Equal(0, db.Login("SH_loginUser", name, "old"))
    End Sub

    <Fact>
    Public Sub LoginOfUnknownMemberGivesZero()
        Assert.Equal(0, db.Login("SH_loginUser", Unique("nobody"), "x"))
    End Sub

    <Fact>
    Public Sub SmallClassIdFindsAddedClassAndZeroForUnknown()
        Dim name As String = Unique("小类")
        Assert.True(ops.AddSmallClass(2, name))
        Dim id As Integer = ops.SmallClassID(name, 2)
        Assert.True(id > 0)
        ' The lookup is per big class, so the same name under big class 1 gives 0.
        Assert.Equal(0, ops.SmallClassID(name, 1))
        Assert.Equal(0, ops.SmallClassID(Unique("none"), 2))
    End Sub

    <Fact>
    Public Sub DatabaseErrorReachesCallerAsSqlException()
        ' A missing procedure must surface to the caller as SqlException with the procedure's name
        ' in its message.
        Dim ex = Assert.Throws(Of SqlException)(Function() db.DS("SH_noSuchProcedure"))
        Assert.Contains("SH_noSuchProcedure", ex.Message)
    End Sub
End Class
