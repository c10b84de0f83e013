// Stand-in for Microsoft.Web.WebView2 (WinForms.WebView2, Core.CoreWebView2, the environment and the
// NavigationCompleted arguments), the browser control that 004_Zennoza's frmGoogleMaps shows. The
// real package runs only on Windows with Edge; a browser is a renderer and is not rebuilt here.
// This is a plain control that lets the form's code run: it keeps the Source it is sent to, reports
// each navigation as completed without success, shows the address and a note that no browser is
// present, and answers every script with "null" (JSON for no result).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Microsoft.Web.WebView2.Core
{
    /// <summary>Options for creating a browser environment; nothing here reads them.</summary>
    public class CoreWebView2EnvironmentOptions
    {
        private readonly string additionalBrowserArguments;
        private readonly string language;

        public CoreWebView2EnvironmentOptions(string additionalBrowserArguments = null, string language = null,
            string targetCompatibleBrowserVersion = null, bool allowSingleSignOnUsingOSPrimaryAccount = false)
        {
            this.additionalBrowserArguments = additionalBrowserArguments;
            this.language = language;
        }
    }

    /// <summary>The browser environment: where its user data would lie.</summary>
    public class CoreWebView2Environment
    {
        private readonly string userDataFolder;

        private CoreWebView2Environment(string userDataFolder)
        {
            this.userDataFolder = userDataFolder;
        }

        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder = null, string userDataFolder = null,
            CoreWebView2EnvironmentOptions options = null)
        {
            return Task.FromResult(new CoreWebView2Environment(userDataFolder));
        }
    }

    /// <summary>Arguments of WebView2.NavigationCompleted.</summary>
    public class CoreWebView2NavigationCompletedEventArgs : EventArgs
    {
        internal CoreWebView2NavigationCompletedEventArgs(bool isSuccess)
        {
            IsSuccess = isSuccess;
        }

        public bool IsSuccess { get; }
    }

    /// <summary>The page side of the control: scripts and objects handed to the page.</summary>
    public class CoreWebView2
    {
        private readonly Dictionary<string, object> hostObjects = new Dictionary<string, object>();
        private readonly CoreWebView2Environment environment;

        internal CoreWebView2(CoreWebView2Environment environment)
        {
            this.environment = environment;
        }

        /// <summary>No script engine is present: every script answers "null".</summary>
        public Task<string> ExecuteScriptAsync(string javaScript)
        {
            return Task.FromResult("null");
        }

        /// <summary>Keeps the object under its name for the page's scripts.</summary>
        public void AddHostObjectToScript(string name, object rawObject)
        {
            hostObjects[name] = rawObject;
        }
    }
}

namespace Microsoft.Web.WebView2.WinForms
{
    using Microsoft.Web.WebView2.Core;

    /// <summary>A control in place of the browser; it shows the address it was sent to.</summary>
    public class WebView2 : Control, ISupportInitialize
    {
        private Uri source;
        private CoreWebView2 core;

        public event EventHandler<CoreWebView2NavigationCompletedEventArgs> NavigationCompleted;

        public WebView2()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            BackColor = SystemColors.Window;
        }

        /// <summary>Nothing until EnsureCoreWebView2Async has run.</summary>
        [Browsable(false)]
        public CoreWebView2 CoreWebView2
        {
            get { return core; }
        }

        /// <summary>Setting it navigates: NavigationCompleted follows, without success.</summary>
        public Uri Source
        {
            get { return source; }
            set
            {
                source = value;
                Invalidate();
                if (value == null) return;
                if (core == null) core = new CoreWebView2(null);
                var args = new CoreWebView2NavigationCompletedEventArgs(false);
                if (IsHandleCreated) BeginInvoke((MethodInvoker)(() => OnNavigationCompleted(args)));
                else OnNavigationCompleted(args);
            }
        }

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (core == null) core = new CoreWebView2(environment);
            return Task.FromResult(0);
        }

        protected virtual void OnNavigationCompleted(CoreWebView2NavigationCompletedEventArgs e)
        {
            NavigationCompleted?.Invoke(this, e);
        }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            string text = "No web browser is present here." + (source == null ? "" : Environment.NewLine + source.OriginalString);
            TextRenderer.DrawText(e.Graphics, text, Font, ClientRectangle, SystemColors.GrayText,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.WordBreak);
        }
    }
}
