' Prints the SQL that the library builds for a few calls.
' Usage: dotnet run --project example -- <TablePrefix> <Language> <ids>, e.g. UT en 1,2
Module Program

    Sub Main(ByVal args As String())
        If args.Length < 3 Then
            Console.WriteLine("Usage: Example <TablePrefix> <Language> <ids>, e.g. UT en 1,2")
            Return
        End If
        Dim oQueries As New Queries
        oQueries.TablePrefix = args(0)
        oQueries.Language = args(1)
        Dim sIDs As String = String.Join(",", args, 2, args.Length - 2)

        Console.WriteLine("Indicators by NIds:")
        Console.WriteLine(oQueries.Get_IndicatorInfo_Ids(sIDs))
        Console.WriteLine("Areas whose parent is given:")
        Console.WriteLine(oQueries.Get_AreaInfo_IDs(sIDs, Queries.IDType.PARENT))
        Console.WriteLine("Time periods:")
        Console.WriteLine(oQueries.GetTimePeriod(sIDs))
    End Sub

End Module
