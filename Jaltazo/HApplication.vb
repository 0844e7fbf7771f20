''' <summary>
''' アプリケーションクラス
''' </summary>
Public Class HApplication

    ''' <summary>
    ''' 実行するクラスのコマンドを実行する
    ''' </summary>
    ''' <param name="FileName">クラスが含まれる.DLLファイル名</param>
    ''' <param name="ClassName">実行するクラスの名前</param>
    ''' <param name="Command">実行するメソッド名</param>
    ''' <param name="Param">クラスへ渡すパラメータ変数の配列</param>
    ''' <returns>実行結果</returns>
    Public Shared Function ExecuteMethod(ByVal FileName As String, ByVal ClassName As String, ByVal Command As String, ByVal Param() As Object) As Object
        ' Stays Nothing when the file is missing, so that case returns Nothing with no message.
        Dim lvRet As Object = Nothing

        Try

            If System.IO.File.Exists(FileName) Then
                Dim lvAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(FileName)
                ' The type name is the DLL file name without extension plus the class name:
                ' Foo.dll and Bar give Foo.Bar.
                Dim lvTypeName As String = System.IO.Path.GetFileNameWithoutExtension(FileName) + "." + ClassName
                ' Returns Nothing if no such type exists; GetType then throws and the Catch below
                ' reports it.
                Dim lvInstance As Object = lvAssembly.CreateInstance(lvTypeName)
                Dim lvType As Type = lvInstance.GetType()
                ' The method is looked up by name only, and Param supplies its arguments in order.
                Dim lvMethod As System.Reflection.MethodInfo = lvType.GetMethod(Command)
                lvRet = lvMethod.Invoke(lvInstance, Param)

            End If

        Catch ex As Exception
            Forms.Dialog.HDialog.MessageError(ex)
            Return Nothing
        End Try

        Return lvRet

    End Function

End Class
