' Where the started site answers (the README's start command).
Public Module Site
    Public Const Url As String = "http://127.0.0.1:8080/mireRix/"
End Module
