Imports System.Globalization

Namespace PdnParser

    ''' <summary>Trace modes of the drive's trace register (TraceDefine.ToPdnTraceMode).</summary>
    Public Enum Modes
        Notdefined = -1
        [Single]
        Auto
        Roll
    End Enum

    ''' <summary>
    ''' Evaluates the formulas of the trace configuration (Calc_SourceA, Calc_PackSize), e.g.
    ''' "fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-30] * fver00 * 10) / 16384);".
    ''' [id] names a drive parameter: CollectParameter lists them, ReplaceParameter puts their
    ''' values in, Interpret computes the statements (assignments; return gives the result) with
    ''' + - * / %, comparisons, &amp;&amp; ||, ?: and the functions pow, abs, sqrt, min, max.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class PdnParser

        ''' <summary>Puts the id of every [id] of formula into parameters (values empty).</summary>
        Public Shared Sub CollectParameter(ByVal formula As String, ByRef parameters As Dictionary(Of String, String))
            parameters = New Dictionary(Of String, String)
            Dim pos As Integer = formula.IndexOf("["c)
            While pos >= 0
                Dim e As Integer = formula.IndexOf("]"c, pos)
                If e < 0 Then Exit While
                Dim id As String = formula.Substring(pos + 1, e - pos - 1)
                If Not parameters.ContainsKey(id) Then parameters.Add(id, String.Empty)
                pos = formula.IndexOf("["c, e)
            End While
        End Sub

        ''' <summary>Replaces each [id] with its value from parameters.</summary>
        Public Shared Function ReplaceParameter(ByVal formula As String, ByVal parameters As Dictionary(Of String, String)) As String
            For Each p As KeyValuePair(Of String, String) In parameters
                formula = formula.Replace("[" & p.Key & "]", "(" & p.Value & ")")
            Next
            Return formula
        End Function

        ''' <summary>Computes formula into value: 0 on success, 1 when it cannot be read.</summary>
        Public Shared Function Interpret(ByVal formula As String, ByRef value As Double) As Integer
            Try
                Dim ev As New Evaluator(formula)
                value = ev.Run()
                Return 0
            Catch ex As DivideByZeroException
                Throw
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "PdnParser: " & formula & " : " & ex.Message)
                Return 1
            End Try
        End Function

        Private Class Evaluator
            Private ReadOnly mText As String
            Private mPos As Integer
            Private ReadOnly mVariables As New Dictionary(Of String, Double)(StringComparer.Ordinal)

            Public Sub New(ByVal text As String)
                mText = text
            End Sub

            Public Function Run() As Double
                Dim last As Double = 0
                Skip()
                While mPos < mText.Length
                    If Peek(";") Then
                        mPos += 1
                    ElseIf PeekWord("return") Then
                        mPos += 6
                        Return Expr()
                    Else
                        Dim save As Integer = mPos
                        Dim name As String = Identifier()
                        Skip()
                        If name.Length > 0 AndAlso Peek("=") AndAlso Not Peek("==") Then
                            mPos += 1
                            mVariables(name) = Expr()
                            last = mVariables(name)
                        Else
                            mPos = save
                            last = Expr()
                        End If
                    End If
                    Skip()
                End While
                Return last
            End Function

            Private Function Expr() As Double
                Dim c As Double = OrExpr()
                Skip()
                If Peek("?") Then
                    mPos += 1
                    Dim a As Double = Expr()
                    Expect(":")
                    Dim b As Double = Expr()
                    Return If(c <> 0, a, b)
                End If
                Return c
            End Function

            Private Function OrExpr() As Double
                Dim v As Double = AndExpr()
                While Peek("||")
                    mPos += 2
                    Dim r As Double = AndExpr()
                    v = If(v <> 0 OrElse r <> 0, 1, 0)
                End While
                Return v
            End Function

            Private Function AndExpr() As Double
                Dim v As Double = Compare()
                While Peek("&&")
                    mPos += 2
                    Dim r As Double = Compare()
                    v = If(v <> 0 AndAlso r <> 0, 1, 0)
                End While
                Return v
            End Function

            Private Function Compare() As Double
                Dim v As Double = Sum()
                For Each op As String In New String() {"==", "!=", "<=", ">=", "<", ">"}
                    If Peek(op) Then
                        mPos += op.Length
                        Dim r As Double = Sum()
                        Dim t As Boolean
                        Select Case op
                            Case "==" : t = (v = r)
                            Case "!=" : t = (v <> r)
                            Case "<=" : t = (v <= r)
                            Case ">=" : t = (v >= r)
                            Case "<" : t = (v < r)
                            Case Else : t = (v > r)
                        End Select
                        Return If(t, 1, 0)
                    End If
                Next
                Return v
            End Function

            Private Function Sum() As Double
                Dim v As Double = Product()
                Do
                    If Peek("+") Then
                        mPos += 1 : v += Product()
                    ElseIf Peek("-") Then
                        mPos += 1 : v -= Product()
                    Else
                        Return v
                    End If
                Loop
            End Function

            Private Function Product() As Double
                Dim v As Double = Unary()
                Do
                    If Peek("*") Then
                        mPos += 1 : v *= Unary()
                    ElseIf Peek("/") Then
                        mPos += 1
                        Dim d As Double = Unary()
                        If d = 0 Then Throw New DivideByZeroException()
                        v /= d
                    ElseIf Peek("%") Then
                        mPos += 1 : v = v Mod Unary()
                    Else
                        Return v
                    End If
                Loop
            End Function

            Private Function Unary() As Double
                If Peek("-") Then mPos += 1 : Return -Unary()
                If Peek("+") Then mPos += 1 : Return Unary()
                If Peek("!") Then mPos += 1 : Return If(Unary() = 0, 1, 0)
                Return Primary()
            End Function

            Private Function Primary() As Double
                Skip()
                If Peek("(") Then
                    mPos += 1
                    Dim v As Double = Expr()
                    Expect(")")
                    Return v
                End If
                If mPos < mText.Length AndAlso (Char.IsDigit(mText(mPos)) OrElse mText(mPos) = "."c) Then
                    Dim start As Integer = mPos
                    While mPos < mText.Length AndAlso (Char.IsLetterOrDigit(mText(mPos)) OrElse mText(mPos) = "."c _
                        OrElse ((mText(mPos) = "+"c OrElse mText(mPos) = "-"c) AndAlso Char.ToUpperInvariant(mText(mPos - 1)) = "E"c))
                        mPos += 1
                    End While
                    Return Double.Parse(mText.Substring(start, mPos - start), CultureInfo.InvariantCulture)
                End If
                Dim name As String = Identifier()
                If name.Length = 0 Then Throw New FormatException("unexpected '" & mText.Substring(mPos) & "'")
                Skip()
                If Peek("(") Then
                    mPos += 1
                    Dim args As New List(Of Double)
                    If Not Peek(")") Then
                        args.Add(Expr())
                        While Peek(",")
                            mPos += 1
                            args.Add(Expr())
                        End While
                    End If
                    Expect(")")
                    Select Case name.ToLowerInvariant()
                        Case "pow" : Return Math.Pow(args(0), args(1))
                        Case "abs" : Return Math.Abs(args(0))
                        Case "sqrt" : Return Math.Sqrt(args(0))
                        Case "min" : Return Math.Min(args(0), args(1))
                        Case "max" : Return Math.Max(args(0), args(1))
                    End Select
                    Throw New FormatException("unknown function " & name)
                End If
                If mVariables.ContainsKey(name) Then Return mVariables(name)
                Throw New FormatException("unknown name " & name)
            End Function

            Private Function Identifier() As String
                Skip()
                Dim start As Integer = mPos
                While mPos < mText.Length AndAlso (Char.IsLetterOrDigit(mText(mPos)) OrElse mText(mPos) = "_"c)
                    mPos += 1
                End While
                Return mText.Substring(start, mPos - start)
            End Function

            Private Function PeekWord(ByVal word As String) As Boolean
                Skip()
                Return String.Compare(mText, mPos, word, 0, word.Length, StringComparison.Ordinal) = 0 _
                    AndAlso (mPos + word.Length >= mText.Length OrElse Not Char.IsLetterOrDigit(mText(mPos + word.Length)))
            End Function

            Private Function Peek(ByVal token As String) As Boolean
                Skip()
                Return String.Compare(mText, mPos, token, 0, token.Length, StringComparison.Ordinal) = 0
            End Function

            Private Sub Expect(ByVal token As String)
                If Not Peek(token) Then Throw New FormatException("'" & token & "' expected")
                mPos += token.Length
            End Sub

            Private Sub Skip()
                While mPos < mText.Length AndAlso Char.IsWhiteSpace(mText(mPos))
                    mPos += 1
                End While
            End Sub
        End Class
    End Class
End Namespace
