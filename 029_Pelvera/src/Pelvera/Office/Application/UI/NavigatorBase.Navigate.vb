Namespace Pelvera.Office.Application.UI
Partial Public MustInherit Class NavigatorBase

    ''' <summary>
    ''' Moves as navigateValue says (NAVIGATE_NEXT, NAVIGATE_BACK or NAVIGATE_FINISH). The first call shows the first
    ''' view. Next and Finish validate and save the active view first; Back does so only when the view asks for it.
    ''' Returns True when the move took place.
    ''' </summary>
    Public Function Navigate(ByVal navigateValue As String) As Boolean Implements INavigator.Navigate
        Dim success As Boolean = False

        If Me.mActiveView Is Nothing Then
            Me.ActivateView(Me.FirstViewName)
            Return Me.mActiveView IsNot Nothing
        End If

        Select Case navigateValue
            Case NAVIGATE_NEXT
                If Me.CanMoveNext() AndAlso Me.mActiveView.Validate() Then
                    Me.mActiveView.Save()
                    Dim nextName As String = Me.NextViewName
                    If nextName <> String.Empty Then
                        Me.mActiveWizardViewIndex += 1
                        Me.ActivateView(nextName)
                        success = True
                    End If
                End If

            Case NAVIGATE_BACK
                If Me.CanMoveBack() Then
                    Dim transition As IWizardViewTransition = Me.GetActiveWizardView()
                    If transition IsNot Nothing AndAlso transition.ValidateOnBack Then
                        If Not Me.mActiveView.Validate() Then
                            Return False
                        End If
                        Me.mActiveView.Save()
                    End If
                    Dim previousName As String = Me.PreviousViewName
                    If previousName <> String.Empty Then
                        Me.mActiveWizardViewIndex -= 1
                        Me.ActivateView(previousName)
                        success = True
                    End If
                End If

            Case NAVIGATE_FINISH
                If Me.CanFinish() AndAlso Me.mActiveView.Validate() Then
                    Me.mActiveView.Save()
                    success = True
                End If
        End Select

        Return success
    End Function

End Class
End Namespace
