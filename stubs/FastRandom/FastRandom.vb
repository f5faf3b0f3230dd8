' Stand-in for the outside FastRandom library, which no package registry serves: only the member
' that the converters call, handing on to System.Random.
Public Class FastRandom
    Private ReadOnly generator As New Random()

    ''' <summary>
    ''' A random integer from lowerBound (inclusive) to upperBound (exclusive).
    ''' </summary>
    Public Function [Next](lowerBound As Integer, upperBound As Integer) As Integer
        Return generator.Next(lowerBound, upperBound)
    End Function
End Class
