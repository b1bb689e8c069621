Imports System.ComponentModel

'''==========================================================
''' <summary>Classe abstraite formulaire centrale
''' </summary>
Public MustInherit Class FormCentral : Inherits DriverCentral

    '''==========================================================
    ''' <summary> Constructeur
    ''' </summary>
    ''' <param name="application">Application Pilote</param>
    ''' <param name="form">Formulaire</param>
    ''' <param name="components">List des composants</param>
    ''' <param name="menuContainer">Container Menu</param>
    ''' <param name="commandContainer">Container Commande</param>
    ''' <param name="entitiesScroll">Scroll Vertical Entités</param>
    ''' <param name="indicesScroll">Scroll Vertical Indices</param>
    Protected Sub New(ByVal application As FormBase, _
                      ByVal form As Form, _
                      ByVal components As IContainer, _
                      ByVal menuContainer As Control, _
                      ByVal commandContainer As Control, _
                      ByVal entitiesScroll As VScrollBar, _
                      ByVal indicesScroll As VScrollBar)
        ' The base constructor runs first, so code it runs during construction cannot see the
        ' parent's session identifier yet.
        MyBase.New(application, form, components, menuContainer, commandContainer, entitiesScroll, indicesScroll)

        ' A null application is accepted here: the copy is skipped and SessionId keeps
        ' whatever the base constructor left, so the screen may run without the parent's
        ' session.
        If Not application Is Nothing Then
            SessionId = application.SessionId
        End If

    End Sub

End Class
