Imports VellaZa.Suite.Controls.ExtensionMethodsEmpty

Namespace Common
    ''' <summary>
    ''' This class represents a collection of parameters that can be used in command line applications.
    ''' </summary>
    Public Class Parameters
        ''' <summary>
        ''' Only the first character of an argument is compared with these. With the defaults
        ''' "--foo" is read as "-foo" and does not match "foo".
        ''' </summary>
        Private _Switches As Char() = New Char() {"/"c, "-"c}
        Private _Parameters As String()

        ''' <summary>
        ''' Gets or sets the array of characters used as switches to indicate the start of a parameter.
        ''' </summary>
        Public Property Switches As Char()
            Get
                Return Me._Switches
            End Get

            Set(ByVal value As Char())
                Me._Switches = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the array of parameters.
        ''' </summary>
        Public Property bx As String()
            Get
                Return Me._Parameters
            End Get

            Set(ByVal value As String())
                Me._Parameters = value
            End Set
        End Property


        ''' <summary>
        ''' Initializes a new instance of the Parameters class and stores the provided parameters.
        ''' </summary>
        ''' <param name="parameters">The array of parameters to be stored.</param>
        Sub New(ByVal parameters As String())
            Me.bx = parameters
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the Parameters class.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Determines whether the specified parameter is contained in the collection of parameters.
        ''' </summary>
        ''' <param name="parameter">The parameter to look for in the array of parameters.</param>
        ''' <returns>True if the parameter is contained in the array of parameters, false otherwise.</returns>
        ''' <exception cref="ArgumentNullException">The exception that is thrown when the parameter is null or empty.</exception>
        ''' <example>
        ''' The following example demonstrates how to use the Contains function.
        ''' <code>
        '''Dim parameters As New Parameters(New String() {"/foo", "/bar", "/baz"})
        '''Dim containsFoo As Boolean = parameters.Contains("foo")
        '''Console.WriteLine("Parameters contains 'foo': " & containsFoo)
        ''' </code>
        ''' </example>
        Public Function Contains(ByVal parameter As String) As Boolean
            ' The query is checked before the argument list, so a bad query throws even when no
            ' arguments were given.
            If parameter.IsEmpty() Then Throw New ArgumentNullException("parameter", "Parameter cannot be empty or null (Nothing in Visual Basic).")
            If Me.bx.IsEmpty Then Return False
            If Me.Switches.IsEmpty Then Throw New ArgumentNullException("Switches", "Parameter cannot be empty or null (Nothing in Visual Basic).")
            ' One leading switch is stripped from the query, so "/foo", "-foo" and "foo" all look
            ' for "foo".
            If StartsWithSwitch(parameter) Then parameter = parameter.Substring(1)
            parameter = parameter.ToLower()

            For Each s As String In Me.bx

                ' Arguments without a leading switch never match, and the length test skips a bare
                ' "/" or "-". Elements must not be Nothing.
                If (s.Length > 1) AndAlso StartsWithSwitch(s) Then

                    ' The rest must match whole and case-insensitively: "/FOO" matches "foo", but
                    ' "/foo:bar" does not.
                    If s.Substring(1).ToLower() = parameter Then
                        Return True
                    End If
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Determines whether the specified parameter is not contained in the collection of parameters.
        ''' </summary>
        ''' <param name="parameter">The parameter to look for in the array of parameters.</param>
        ''' <returns>True if the parameter is not contained in the array of parameters, false otherwise.</returns>
        Public Function DoesNotContain(ByVal parameter As String) As Boolean
            ' Throws in the same cases as Contains.
            Return Not Me.Contains(parameter)
        End Function

        Private Function StartsWithSwitch(ByVal parameter As String) As Boolean
            For Each sw As Char In Me.Switches
                If parameter.StartsWith(sw) Then
                    Return True
                End If
            Next

            Return False
        End Function
    End Class
End Namespace
