' Runs every Public Shared Sub of the classes named *Tests against the running site (LORVETO_URL)
' and prints "N passed, N failed"; the exit code is the number failed.
Public Module Program

    Public Function Main() As Integer
        Dim passed = 0, failed = 0
        For Each t In GetType(Program).Assembly.GetTypes().Where(Function(x) x.Name.EndsWith("Tests")).OrderBy(Function(x) x.Name)
            For Each m In t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).Where(Function(x) x.GetParameters().Length = 0)
                Try
                    m.Invoke(Nothing, Nothing)
                    passed += 1
                    Console.WriteLine($"PASS {t.Name}.{m.Name}")
                Catch ex As Reflection.TargetInvocationException
                    failed += 1
                    Console.WriteLine($"FAIL {t.Name}.{m.Name}: {ex.InnerException}")
                End Try
            Next
        Next
        Console.WriteLine($"{passed} passed, {failed} failed")
        Return failed
    End Function

    Public Sub Check(condition As Boolean, message As String)
        If Not condition Then Throw New Exception(message)
    End Sub

End Module
