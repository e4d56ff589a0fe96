'*** スタブ (代替品) ***
'メーカーのパスワード照合 (ライセンスサーバー) の代わり。ここでは照合できないため、
'空のものも含めてどのパスワードも拒否する。パスワードを作る処理はない。
Module basPassCheck

    Public Function Check_Password(ByVal strProductID As String, ByVal strPass As String) As Integer
        '0:正しい -1:違う
        Return -1
    End Function

End Module
