Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Extended.Common.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Day after tomorrow.
        '</summary>
        Friend ReadOnly Property VerbalDate_DayAfter() As String
            Get
                Return ResourceManager.GetString("VerbalDate_DayAfter", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Day before yesterday.
        '</summary>
        Friend ReadOnly Property VerbalDate_DayBefore() As String
            Get
                Return ResourceManager.GetString("VerbalDate_DayBefore", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Last.
        '</summary>
        Friend ReadOnly Property VerbalDate_Last() As String
            Get
                Return ResourceManager.GetString("VerbalDate_Last", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Next.
        '</summary>
        Friend ReadOnly Property VerbalDate_Next() As String
            Get
                Return ResourceManager.GetString("VerbalDate_Next", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to at.
        '</summary>
        Friend ReadOnly Property VerbalDate_TimeAt() As String
            Get
                Return ResourceManager.GetString("VerbalDate_TimeAt", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Today.
        '</summary>
        Friend ReadOnly Property VerbalDate_Today() As String
            Get
                Return ResourceManager.GetString("VerbalDate_Today", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Tomorrow.
        '</summary>
        Friend ReadOnly Property VerbalDate_Tommorow() As String
            Get
                Return ResourceManager.GetString("VerbalDate_Tommorow", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string similar to Yesterday.
        '</summary>
        Friend ReadOnly Property VerbalDate_Yesterday() As String
            Get
                Return ResourceManager.GetString("VerbalDate_Yesterday", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
