#If _MyType <> "Empty" Then
Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider hands out one instance per thread. Computer, User, Windows or Log read on
        ''' different threads are separate objects.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        ''' <summary>
        ''' The provider creates the User lazily, on the first read of the User property on a given
        ''' thread. Nothing is built when the module is initialized.
        ''' </summary>
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        ''' <summary>
        ''' Because Windows is per thread, a window cached in one thread's MyWindows is not seen
        ''' from another thread.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        ''' <summary>
        ''' Only the provider is created here. A Log object exists on a thread only after Log is
        ''' read there, and later reads on that thread return the same object.
        ''' </summary>
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Returns Nothing when no WPF Application exists. Throws InvalidCastException if
                ' the running Application is not this project's Application class.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' No locking is needed here: GetInstance works on per-thread storage, so two
                ' threads reading Computer at the same moment never race to build or share one
                ' instance.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information for the current user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' The result is cached per thread, so code that stores it and passes it to another
                ' thread hands over the first thread's object, not that thread's own User.
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns the Log object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Each thread's first read builds the Log with the type's parameterless
                ' constructor, which the provider's New constraint requires. Later reads on that
                ' thread reuse it.
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Provides access to WPF Windows in this application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Example: the UI thread reads Windows.Main, which builds Main and caches it in
                ' the UI thread's MyWindows. A worker thread that then reads Windows.Main gets its
                ' own MyWindows, whose m_Main is Nothing, so a second Main is constructed on the
                ' worker thread.
                Return s_Windows.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' The window properties are written out below, so no MyGroupCollection attribute makes the
        ''' compiler generate them a second time.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows
            ''' <summary>
            ''' These backing fields are Public, so code can read or assign them directly and bypass
            ''' both the getter's creation and the setter's checks.
            ''' </summary>
            Public m_AboutUs As AboutUs
            ''' <summary>
            ''' Holds the BibleUpdateCenter built by its getter, or Nothing before the first read
            ''' and after the property is set to Nothing. Each backing field pairs with exactly one
            ''' property below.
            ''' </summary>
            Public m_BibleUpdateCenter As BibleUpdateCenter
            Public m_BookIntrudoctionWindow As BookIntrudoctionWindow
            Public m_Bookmark As Bookmark
            Public m_CommentaryUpdateCenter As CommentaryUpdateCenter
            Public m_ExportNote As ExportNote
            Public m_ImportNote As ImportNote
            Public m_Lockfile As Lockfile
            ''' <summary>
            ''' A Main created directly with New elsewhere is not stored here, so reading the Main
            ''' property afterwards still builds a second Main window.
            ''' </summary>
            Public m_Main As Main
            Public m_Map As Map
            Public m_MessageWindow As MessageWindow
            Public m_NoteList As NoteList
            Public m_parallelverse As parallelverse
            Public m_Splash As Splash
            Public m_supportcenter As supportcenter
            Public m_MapUpdateCenter As MapUpdateCenter
            Public m_VersionChecker As VersionChecker
            Public m_VisibilityofBible As VisibilityofBible

            ''' <summary>
            ''' Every window property below follows this pattern. A read creates the window on
            ''' demand; a write accepts only the current instance or Nothing.
            ''' </summary>
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property AboutUs() As AboutUs
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Built on first read; later reads return the same instance while the field
                    ' stays set. The field is assigned only after the constructor returns, so it
                    ' is still Nothing during construction.
                    m_AboutUs = Create__Instance__(m_AboutUs)
                    ' The getter returns the field, not the helper's result directly, so the
                    ' caller always receives the instance that is now cached.
                    Return m_AboutUs
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As AboutUs)
                    ' Re-assigning the cached instance, including Nothing while nothing is cached,
                    ' is a no-op.
                    If value Is m_AboutUs Then Return
                    ' Assigning Nothing only drops the cached reference through
                    ' Dispose__Instance__; an open window is not closed.
                    If value Is Nothing Then
                        ' Dispose__Instance__ takes the field ByRef, so after this call m_AboutUs
                        ' is Nothing and the next read constructs a fresh window. Set AboutUs =
                        ' Nothing, then read AboutUs, and the result Is not the earlier instance.
                        Dispose__Instance__(m_AboutUs)
                        ' Returning here keeps the Nothing case from falling through to the Throw
                        ' below.
                        Return
                    End If
                    ' Any other window is rejected, so the field only ever holds Nothing or an
                    ' instance the getter built.
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            ''' <summary>
            ''' BibleUpdateCenter reads and writes only m_BibleUpdateCenter, so each window type is
            ''' cached on its own. Clearing this property leaves every other cached window in place.
            ''' </summary>
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property BibleUpdateCenter() As BibleUpdateCenter
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_BibleUpdateCenter = Create__Instance__(m_BibleUpdateCenter)
                    Return m_BibleUpdateCenter
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As BibleUpdateCenter)
                    ' Is compares references, not Equals, so only the very object already cached
                    ' counts as a no-op. A second BibleUpdateCenter that looks equal does not.
                    If value Is m_BibleUpdateCenter Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_BibleUpdateCenter)
                        Return
                    End If
                    ' A different BibleUpdateCenter, even one built with New, is refused here, and
                    ' m_BibleUpdateCenter keeps its old value.
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property BookIntrudoctionWindow() As BookIntrudoctionWindow
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Suppose the BookIntrudoctionWindow constructor reads
                    ' My.Windows.BookIntrudoctionWindow on the same thread. Create__Instance__
                    ' then finds that type already recorded and throws InvalidOperationException,
                    ' which propagates out of this getter.
                    m_BookIntrudoctionWindow = Create__Instance__(m_BookIntrudoctionWindow)
                    Return m_BookIntrudoctionWindow
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As BookIntrudoctionWindow)
                    If value Is m_BookIntrudoctionWindow Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_BookIntrudoctionWindow)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Bookmark() As Bookmark
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Two reads in a row return the same Bookmark object. On the second read,
                    ' Create__Instance__ only passes the non-Nothing field back.
                    m_Bookmark = Create__Instance__(m_Bookmark)
                    Return m_Bookmark
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As Bookmark)
                    If value Is m_Bookmark Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_Bookmark)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property CommentaryUpdateCenter() As CommentaryUpdateCenter
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Create__Instance__ carries the New constraint, so CommentaryUpdateCenter
                    ' must keep a public parameterless constructor for this getter to compile.
                    m_CommentaryUpdateCenter = Create__Instance__(m_CommentaryUpdateCenter)
                    Return m_CommentaryUpdateCenter
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As CommentaryUpdateCenter)
                    If value Is m_CommentaryUpdateCenter Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_CommentaryUpdateCenter)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ExportNote() As ExportNote
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' The getter only constructs ExportNote and never calls Show, so the caller
                    ' still decides whether and how the window is displayed.
                    m_ExportNote = Create__Instance__(m_ExportNote)
                    Return m_ExportNote
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As ExportNote)
                    If value Is m_ExportNote Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_ExportNote)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ImportNote() As ImportNote
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' If the ImportNote constructor throws, this assignment never runs and
                    ' m_ImportNote stays Nothing. The next read then tries construction again.
                    m_ImportNote = Create__Instance__(m_ImportNote)
                    Return m_ImportNote
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As ImportNote)
                    If value Is m_ImportNote Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_ImportNote)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Lockfile() As Lockfile
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Create__Instance__ receives a copy of the field's value, not the field
                    ' itself, so this assignment is what stores a newly built Lockfile.
                    m_Lockfile = Create__Instance__(m_Lockfile)
                    Return m_Lockfile
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As Lockfile)
                    If value Is m_Lockfile Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_Lockfile)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Main() As Main
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Once m_Main is set, Create__Instance__ returns it unchanged and never
                    ' touches the per-thread creation table. A later read of Main therefore costs
                    ' only a Nothing check.
                    m_Main = Create__Instance__(m_Main)
                    Return m_Main
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As Main)
                    If value Is m_Main Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_Main)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Map() As Map
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_Map = Create__Instance__(m_Map)
                    Return m_Map
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As Map)
                    If value Is m_Map Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_Map)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property MessageWindow() As MessageWindow
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Suppose MessageWindow is set to Nothing and then read again. The read gives
                    ' a new window, while the old one, if still open, stays on screen untracked by
                    ' this property.
                    m_MessageWindow = Create__Instance__(m_MessageWindow)
                    Return m_MessageWindow
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As MessageWindow)
                    If value Is m_MessageWindow Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_MessageWindow)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property NoteList() As NoteList
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Because the Set accepts only Nothing or the cached object, assigning New
                    ' NoteList() to this property throws ArgumentException. Through this property,
                    ' m_NoteList is filled only by reading it.
                    m_NoteList = Create__Instance__(m_NoteList)
                    Return m_NoteList
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As NoteList)
                    If value Is m_NoteList Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_NoteList)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property parallelverse() As parallelverse
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_parallelverse = Create__Instance__(m_parallelverse)
                    Return m_parallelverse
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As parallelverse)
                    If value Is m_parallelverse Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_parallelverse)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Splash() As Splash
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' Closing the splash window does not clear m_Splash; only assigning Nothing to
                    ' Splash does. A read after the window was shown and closed therefore returns
                    ' that same closed instance.
                    m_Splash = Create__Instance__(m_Splash)
                    Return m_Splash
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As Splash)
                    If value Is m_Splash Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_Splash)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property supportcenter() As supportcenter
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_supportcenter = Create__Instance__(m_supportcenter)
                    Return m_supportcenter
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As supportcenter)
                    If value Is m_supportcenter Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_supportcenter)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property MapUpdateCenter() As MapUpdateCenter
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_MapUpdateCenter = Create__Instance__(m_MapUpdateCenter)
                    Return m_MapUpdateCenter
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As MapUpdateCenter)
                    If value Is m_MapUpdateCenter Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_MapUpdateCenter)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property VersionChecker() As VersionChecker
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    ' The Window constraint on Create__Instance__ applies to every property type
                    ' here, so VersionChecker must derive from Window like the others.
                    m_VersionChecker = Create__Instance__(m_VersionChecker)
                    Return m_VersionChecker
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As VersionChecker)
                    If value Is m_VersionChecker Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_VersionChecker)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property VisibilityofBible() As VisibilityofBible
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Get
                    m_VisibilityofBible = Create__Instance__(m_VisibilityofBible)
                    Return m_VisibilityofBible
                End Get
                <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
                Set(ByVal value As VisibilityofBible)
                    If value Is m_VisibilityofBible Then Return
                    If value Is Nothing Then
                        Dispose__Instance__(m_VisibilityofBible)
                        Return
                    End If
                    Throw New ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, starting as Nothing. An initializer
            ''' here would apply on one thread only, which is why the table is allocated on first
            ''' use below.
            ''' </summary>
            <Global.System.ThreadStatic()> _
            Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            ''' <summary>
            ''' Returns the given instance when it is set; otherwise it constructs a new T, with the
            ''' table guarding against re-entry. Trace for a first read of Main on a thread:
            ''' instance is Nothing and the table is Nothing, so the table is allocated. Main is
            ''' added, New Main runs, Main is removed in Finally, and the window is returned for the
            ''' getter to store. If Main's constructor reads My.Windows.Main, m_Main is still
            ''' Nothing and the table holds Main, so that inner call throws.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                ' Only a Nothing instance leads to construction; a set instance goes straight to
                ' the Else branch.
                If instance Is Nothing Then
                    ' The table is Nothing only until the first window construction on this
                    ' thread.
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' The table is keyed by window type, so only a type already recorded on
                        ' this thread is rejected. Other window types can still be created from
                        ' inside a constructor.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            ' The throw happens inside the outer New T call, so it unwinds through
                            ' that call's Finally, which removes the type. Unless the constructor
                            ' catches it, the original read fails too and its field stays Nothing.
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The table is allocated once per thread and then reused. Each Add is
                        ' paired with a Remove in Finally, so the table is empty whenever no
                        ' window construction is in progress on this thread.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' The type is recorded while its constructor runs. A constructor that reads
                    ' its own My.Windows property therefore hits the check above instead of
                    ' recursing through this method again; once the constructor is done, the type
                    ' can be created again.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    ' If the constructor throws, the exception propagates and the caller's field
                    ' stays Nothing.
                    Try
                        ' New T invokes the public parameterless constructor that the New
                        ' constraint guarantees. The result goes straight back to the property
                        ' getter, which assigns it to the backing field.
                        Return New T
                    Finally
                        ' Removing the type in Finally matters when the constructor throws.
                        ' Otherwise the type would stay recorded, and every later read of that
                        ' property on this thread would throw InvalidOperationException even with
                        ' no constructor running.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    ' A cached window is handed back even if it has been closed, because this
                    ' helper does not inspect the window's state.
                    Return instance
                End If
            End Function
            ''' <summary>
            ''' Being generic over Window lets one helper serve every window property; T is inferred
            ''' from the field passed in.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                ' ByRef lets this clear the caller's backing field itself; the window is not
                ' closed or otherwise touched here.
                instance = Nothing
            End Sub

            ''' <summary>
            ''' A public parameterless constructor lets ThreadSafeObjectProvider create MyWindows;
            ''' it is hidden from IntelliSense.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                ' Only Object's constructor runs, so every backing field starts as Nothing and no
                ' window exists until its property is first read.
                MyBase.New()
            End Sub
            ''' <summary>
            ''' Equals, GetHashCode and ToString only forward to Object. They are marked
            ''' EditorBrowsable Never so they stay out of the member list on My.Windows.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
                   <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                ' Object.Equals compares references, so two MyWindows objects are equal only when
                ' they are the same instance, which for My.Windows means the same thread's object.
                Return MyBase.Equals(o)
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                ' Object.GetHashCode is identity-based, which keeps it consistent with the
                ' reference equality above.
                Return MyBase.GetHashCode
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                ' Overloads hides Object.GetType by name and signature for callers that can see
                ' this Friend member. Because MyWindows is NotInheritable, the fixed
                ' GetType(MyWindows) always matches the runtime type.
                Return GetType(MyWindows)
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                ' Object.ToString returns the type's full name, so this gives the MyWindows type
                ' name and nothing about the cached windows.
                Return MyBase.ToString
            End Function
        End Class

    End Module
End Namespace
#End If
