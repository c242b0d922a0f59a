' Status markers for a form. Each warn_tick shows either a green Wingdings glyph or a red "!", and
' after every change it asks the warn_tick_Parent it is registered with to recompute. The parent
' turns green only when all of its registered children are done. Registration goes through
' addChild, which also sets the child's parent link.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace myCustomControl

    Public Class warn_tick
        Inherits TextBlock


        Private myparent As warn_tick_Parent
        ''' <summary>
        ''' The done field mirrors the state last shown, and getDone reads it.
        ''' </summary>
        Private done As Boolean

        Sub New() : End Sub

        Sub isDone(ByVal a As Boolean)

            If (a) Then
                Me.Foreground = New SolidColorBrush(Colors.Green)
                Me.FontFamily = New FontFamily("WingDings")
                Me.Text = Convert.ToChar(61692)
                done = True
                ' A tick that was never passed to addChild has no parent and updates only itself.
                If Not myparent Is Nothing Then
                    myparent.checkChildren()
                End If
            Else
                Me.Foreground = New SolidColorBrush(Colors.Red)
                Me.FontFamily = New FontFamily("Arial")
                Me.Text = "!"
                done = False
                If Not myparent Is Nothing Then
                    myparent.checkChildren()
                End If
            End If

        End Sub

        Function getDone() As Boolean
            Return (done)
        End Function

        Function getParent() As warn_tick_Parent
            Return (myparent)
        End Function

        Sub setParent(ByRef p As warn_tick_Parent)
            myparent = p
        End Sub

    End Class

    Public Class warn_tick_Parent
        Inherits TextBlock

        Private kids As New List(Of warn_tick)
        Private done As Boolean
        Sub New() : End Sub

        Sub isDone(ByVal a As Boolean)

            If (a) Then
                Me.Foreground = New SolidColorBrush(Colors.Green)

                Me.FontFamily = New FontFamily("WingDings")

                Me.Text = Convert.ToChar(61692)

                done = True
            Else
                Me.Foreground = New SolidColorBrush(Colors.Red)
                Me.FontFamily = New FontFamily("Arial")
                Me.Text = "!"

                done = False
            End If

        End Sub

        ''' <summary>
        ''' Adding does not trigger a recheck, so the parent's look stays the same until a child's
        ''' isDone runs; adding the same tick twice lists it twice.
        ''' </summary>
        Sub addChild(ByRef c As warn_tick)

            kids.Add(c)
            c.setParent(Me)

        End Sub


        ''' <summary>
        ''' The scan stops at the first child that is not done. With no children, allDone stays True
        ''' and the parent shows green; with two children where one is not done, it shows red.
        ''' </summary>
        Sub checkChildren()

            Dim allDone As Boolean = True

            For i As Integer = 0 To kids.Count - 1
                If (kids(i).getDone = False) Then
                    allDone = False
                    Exit For
                End If
            Next

            If (allDone) Then
                isDone(True)
            Else
                isDone(False)
            End If

        End Sub

        Function getDone() As Boolean
            Return (done)
        End Function

    End Class

End Namespace
