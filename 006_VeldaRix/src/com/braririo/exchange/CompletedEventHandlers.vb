' The completion delegates of the two web-service proxies (QuoExchangeService, linked from
' 004_Zennoza, and vaucher.Service): each operation's *Completed event passes the proxy and
' that operation's result arguments to its handler.
Namespace com.braririo.exchange

    ''' <summary>
    ''' Every delegate here has the same shape, an untyped sender plus an args object, so the args
    ''' type is the only thing that tells one operation's handler from another's; a handler that
    ''' needs the proxy must cast sender itself.
    ''' </summary>
    Public Delegate Sub AddToCartCompletedEventHandler(ByVal sender As Object, ByVal e As AddToCartCompletedEventArgs)
    ''' <summary>
    ''' cScript.CheckForUpdates and CheckForUpdateVersion call the service's CheckForUpdates
    ''' synchronously and read ErrorNo and ErrorDesc from its ByRef arguments, so this handler plays
    ''' no part in their result.
    ''' </summary>
    Public Delegate Sub CheckForUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As CheckForUpdatesCompletedEventArgs)
    Public Delegate Sub EShopURLCompletedEventHandler(ByVal sender As Object, ByVal e As EShopURLCompletedEventArgs)
    Public Delegate Sub GetMapTilesDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetMapTilesDataCompletedEventArgs)
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub LoginXTCompletedEventHandler(ByVal sender As Object, ByVal e As LoginXTCompletedEventArgs)
    Public Delegate Sub ActivateCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateCompletedEventArgs)
    Public Delegate Sub GetSubscriptionDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetSubscriptionDataCompletedEventArgs)
    Public Delegate Sub GetSubscriptionDataXTCompletedEventHandler(ByVal sender As Object, ByVal e As GetSubscriptionDataXTCompletedEventArgs)
    Public Delegate Sub DeactivateCompletedEventHandler(ByVal sender As Object, ByVal e As DeactivateCompletedEventArgs)
    Public Delegate Sub CheckDiskIDCompletedEventHandler(ByVal sender As Object, ByVal e As CheckDiskIDCompletedEventArgs)
    Public Delegate Sub SynchroniseDiskIDsCompletedEventHandler(ByVal sender As Object, ByVal e As SynchroniseDiskIDsCompletedEventArgs)
    Public Delegate Sub SynchroniseDiskIDsExCompletedEventHandler(ByVal sender As Object, ByVal e As SynchroniseDiskIDsExCompletedEventArgs)
    Public Delegate Sub CheckSyncFilesFlagCompletedEventHandler(ByVal sender As Object, ByVal e As CheckSyncFilesFlagCompletedEventArgs)
    Public Delegate Sub SetSyncFilesFlagCompletedEventHandler(ByVal sender As Object, ByVal e As SetSyncFilesFlagCompletedEventArgs)
    Public Delegate Sub PushSyncFileCompletedEventHandler(ByVal sender As Object, ByVal e As PushSyncFileCompletedEventArgs)
    Public Delegate Sub MobilePushSyncFileCompletedEventHandler(ByVal sender As Object, ByVal e As MobilePushSyncFileCompletedEventArgs)
    Public Delegate Sub PullSyncFileCompletedEventHandler(ByVal sender As Object, ByVal e As PullSyncFileCompletedEventArgs)
    Public Delegate Sub GetDevicesForUserCompletedEventHandler(ByVal sender As Object, ByVal e As GetDevicesForUserCompletedEventArgs)
    Public Delegate Sub ForgotPasswordCompletedEventHandler(ByVal sender As Object, ByVal e As ForgotPasswordCompletedEventArgs)
    Public Delegate Sub PushGpxCompletedEventHandler(ByVal sender As Object, ByVal e As PushGpxCompletedEventArgs)
    Public Delegate Sub GetGpxListCompletedEventHandler(ByVal sender As Object, ByVal e As GetGpxListCompletedEventArgs)
    ''' <summary>
    ''' DeleteGpx is the one operation whose handler gets the base
    ''' System.ComponentModel.AsyncCompletedEventArgs. Its handler therefore sees only Error,
    ''' Cancelled and UserState, and no result value.
    ''' </summary>
    Public Delegate Sub DeleteGpxCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace

Namespace com.braririo.exchange.vaucher

    ''' <summary>
    ''' This delegate sits in its own vaucher namespace, so code in com.braririo.exchange has to
    ''' qualify it through vaucher.
    ''' </summary>
    Public Delegate Sub UseVaucherCodeCompletedEventHandler(ByVal sender As Object, ByVal e As UseVaucherCodeCompletedEventArgs)

End Namespace
