Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.CalcEngine
Imports Infragistics.Shared

Namespace Global.Infragistics.Shared
    ''' <summary>
    ''' LocalizedUltraPropertyPageAttribute attribute.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">
    ''' The LocalizedUltraPropertyPageAttribute attributes are used to specify 
    ''' property pages that should be used with a given <see cref="UltraPropertyGrid">UltraPropertyGrid</see> 
    ''' control. Instances of LocalizedUltraPropertyPageAttribute are usually 
    ''' applied directly at the class level for user controls.
    ''' <seealso cref="UltraPropertyGrid.SelectedObject"/> 
    ''' <seealso cref="UltraPropertyGrid.SelectedObjects"/>
    ''' </p>
    ''' <example>
    ''' <para>
    ''' This example takes a user control that has a custom property and applies 
    ''' an attribute to it which is then used to open a custom UI type editor.
    ''' <code>
    ''' <b>Imports</b> System.Windows.Forms
    ''' <b>Imports</b> Infragistics.Win.UltraWinPropertyGrid
    '''	Namespace Infragistics.Win.UltraWinPropertyGrid.Samples
    '''	Inherit System.Windows.Forms.UserControl
    '''		
    '''	&lt;UltraPropertyPage("AA",GetType(MyUserControlA)&gt; 
    '''	&lt;UltraPropertyPage("BB",GetType(MyUserControl)&gt;
    '''	 Class myClass
    '''	End Class
    ''' </code>
    ''' </para>
    ''' </example>
    ''' </remarks>
    ''' <seealso cref="UltraPropertyGrid"/> 
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=True)> _
    Friend NotInheritable Class LocalizedUltraPropertyPageAttribute
        Inherits UltraPropertyPageAttribute

#Region "LocalizedUltraPropertyPageAttribute"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="tabCaption"></param>
        ''' <param name="ultraPropControlType"></param>
        Public Sub New(ByVal tabCaption As String, ByVal ultraPropControlType As System.Type)
            ' tabCaption is a resource name. TabCaption turns it into text on every read.
            MyBase.New(tabCaption, ultraPropControlType)
        End Sub


        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="tabCaption"></param>
        ''' <param name="ultraPropControlType"></param>
        Public Sub New(ByVal tabCaption As String, ByVal ultraPropControlType As String)
            MyBase.New(tabCaption, ultraPropControlType)
        End Sub
#End Region

#Region "TabCaption"

        ''' <summary>
        ''' Returns the Tabs Caption. Overriden
        ''' </summary>
        ''' <remarks>
        ''' <p class="body">Tab Caption is returned here.</p>
        ''' </remarks>
        Public Overrides ReadOnly Property TabCaption() As String
            Get
                ' No caching, so the base value stays the resource name and each read performs a
                ' fresh, uncustomized lookup.
                Return SR.GetUncustomizedString(MyBase.TabCaption)
            End Get
        End Property
#End Region

    End Class
End Namespace
