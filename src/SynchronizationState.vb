''' <summary>
''' Holds the progress of a synchronization run: the current phase, the index of the element being
''' handled, and the element total. SynchronizationMessages maps each phase to a French format
''' string whose {0} and {1} slots take those two numbers. For example, element 3 of 10 during
''' customer retrieval fills in "3/10".
''' </summary>
Public Class SynchronizationState
    Public SynchronizationStep As SynchronizationStep
    Public CurrentElementIndex As Integer
    Public ElementsCount As Integer

    Public Sub New(pSynchronizationStep As SynchronizationStep, pCurrentElementIndex As Integer, pElementsCount As Integer)
        SynchronizationStep = pSynchronizationStep
        CurrentElementIndex = pCurrentElementIndex
        ElementsCount = pElementsCount
    End Sub
End Class

Public Class SynchronizationMessages
    Public Shared ReadOnly TasksRetreiving As String = "Récupération des tâches {0}/{1}"

    Public Shared ReadOnly SalesInitiativesRetreiving As String = "Récupération des actions commerciales {0}/{1}"
    Public Shared ReadOnly SalesInitiativesSynchronization As String = "Synchronisation des actions commerciales {0}/{1}"

    Public Shared ReadOnly CustomersRetreiving As String = "Récupération des clients {0}/{1}"
    Public Shared ReadOnly CustomersSynchronization As String = "synchronisation des clients {0}/{1}"

    ''' <summary>
    ''' A step outside the five cases returns an empty string, because message starts empty and no
    ''' case replaces it.
    ''' </summary>
    Public Shared Function GetMessage(synchronizationStep As SynchronizationStep) As String
        Dim message = String.Empty

        Select Case synchronizationStep
            Case SynchronizationStep.TasksRetreiving
                message = TasksRetreiving
            Case SynchronizationStep.CustomersRetreiving
                message = CustomersRetreiving
            Case SynchronizationStep.CustomersSynchronization
                message = CustomersSynchronization
            Case SynchronizationStep.SalesInitiativesRetreiving
                message = SalesInitiativesRetreiving
            Case SynchronizationStep.SalesInitiativesSynchronization
                message = SalesInitiativesSynchronization

        End Select
        Return message
    End Function

End Class

''' <summary>
''' The phase ids that Synchro raises with OnProgress.
''' </summary>
Public Enum SynchronizationStep
    ''' <summary>
    ''' Each value is set explicitly rather than by position, so reordering the members keeps their
    ''' numbers.
    ''' </summary>
    TasksRetreiving = 0
    SalesInitiativesSynchronization = 1
    SalesInitiativesRetreiving = 2
    CustomersRetreiving = 3
    CustomersSynchronization = 4
End Enum
