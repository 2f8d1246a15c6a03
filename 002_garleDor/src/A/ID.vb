Imports garleDor
Namespace Global.A
    ''' <summary>
    ''' Defines a two part ID class
    ''' </summary>
    ''' <typeparam name="TValue"></typeparam>
    <System.Diagnostics.DebuggerDisplay("Value={Value}, Occurrence={Occurrence}")>
    Friend NotInheritable Class ID(Of TValue, TOccurrence)
        Implements IEquatable(Of ID(Of TValue, TOccurrence))

#Region "Constructors"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="ID"/> class.
        ''' </summary>
        ''' <param name="Value">The value.</param>
        ''' <param name="Occurrence">The occurence position.</param>
        Sub New(Value As TValue, Occurrence As TOccurrence)
            Me._Value = Value
            Me._Occurrence = Occurrence
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Both parts are ReadOnly, so the hash cannot change while an ID is used as a dictionary
        ''' key.
        ''' </summary>
        Private ReadOnly _Value As TValue
        ''' <summary>
        ''' Gets the value.
        ''' </summary>
        ''' <value>
        ''' The value.
        ''' </value>
        Public ReadOnly Property Value As TValue
            Get
                Return Me._Value
            End Get
        End Property

        Private ReadOnly _Occurrence As TOccurrence
        ''' <summary>
        ''' Gets the occurrence.
        ''' </summary>
        ''' <value>
        ''' The occurrence.
        ''' </value>
        Public ReadOnly Property Occurrence As TOccurrence
            Get
                Return Me._Occurrence
            End Get
        End Property

#End Region

#Region "Method Overloading"

        ''' <summary>
        ''' Returns a <see cref="T:System.String" /> that represents this instance.
        ''' </summary>
        ''' <returns>
        ''' A <see cref="T:System.String" /> that represents this instance.
        ''' </returns>
        Public Overrides Function ToString() As String
            Return String.Format("{{ Value = {0}, Occurrence = {1} }}", Me._Value, Me._Occurrence)
        End Function

        ''' <summary>
        ''' Returns a hash code for this instance.
        ''' </summary>
        ''' <returns>
        ''' A hash code for this instance, suitable for use in hashing algorithms and data structures like a hash table. 
        ''' </returns>
        Public Overrides Function GetHashCode() As Integer
            Dim hashCode As Long = 1445180945
            ' Null parts contribute 0, which matches Equals treating two nulls as equal. Order
            ' matters: swapping Value and Occurrence gives a different hash. Each step keeps the low
            ' 32 bits, as the products overflow an Integer.
            hashCode = (hashCode * -1521134295 + If(Me._Value IsNot Nothing, Me._Value.GetHashCode(), 0)) And &HFFFFFFFFL
            Return CInt((hashCode * -1521134295 + If(Me._Occurrence IsNot Nothing, Me._Occurrence.GetHashCode(), 0)) And &H7FFFFFFFL)
        End Function

        Public Overloads Function Equals(val As ID(Of TValue, TOccurrence)) As Boolean Implements IEquatable(Of ID(Of TValue, TOccurrence)).Equals

            If val Is Nothing Then Return False

            ' Boxing to Object lets the Nothing checks compile for any TValue or TOccurrence. A value type never boxes
            ' to Nothing, so it always takes the Equals branch.
            Dim a As Object = Me._Value
            Dim b As Object = val._Value
            ' Two nulls count as equal, but one null against a non-null does not. Value is checked
            ' first, so a Value mismatch returns before Occurrence is read.
            If Not If(a IsNot Nothing AndAlso b IsNot Nothing, a.Equals(b), a Is b) Then Return False

            a = Me._Occurrence
            b = val._Occurrence
            If a Is Nothing OrElse b Is Nothing Then
                Return a Is b
            Else
                Return a.Equals(b)
            End If

        End Function

        ''' <summary>
        ''' Determines whether the specified <see cref="T:System.Object" /> is equal to this instance.
        ''' </summary>
        ''' <param name="obj">The <see cref="T:System.Object" /> to compare with this instance.</param>
        ''' <returns>
        ''' true if the specified <see cref="T:System.Object" /> is equal to this instance; otherwise, false.
        ''' </returns>
        Public Overrides Function Equals(obj As Object) As Boolean
            ' Anything that is not an ID with the same type arguments casts to Nothing and
            ' compares unequal.
            Return Me.Equals(TryCast(obj, ID(Of TValue, TOccurrence)))
        End Function

#End Region

    End Class

End Namespace
