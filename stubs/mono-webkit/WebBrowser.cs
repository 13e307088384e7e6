// Stand-in browser engine: mono's WebBrowser control has no engine on Debian, and loads this one
// (assembly mono-webkit, class Mono.WebKit.WebBrowser) when MONO_BROWSER_ENGINE=webkit and MONO_PATH finds it.
// It fetches pages over HTTP, reads their title and body, and shows the body's text in a Label in the
// control; every other member is empty. C#, not VB: VB cannot implement IWebBrowser, whose
// CreateNewWindow event's delegate returns a value (BC31084). One object is browser, navigation,
// document and element (body and document element alike).
using System;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
#pragma warning disable 67
    public class WebBrowser : IWebBrowser, INavigation, IDocument, IElement
    {
        string page = "<html><head><title></title></head><body></body></html>";
        Label screen;

        public bool Load(IntPtr handle, int width, int height)
        {
            // The page appears only as plain text in a Label that fills the control, with markup
            // stripped, whereas a real browser engine renders the HTML.
            screen = new Label { Dock = DockStyle.Fill, UseMnemonic = false, Text = InnerText };
            Control.FromHandle(handle).Controls.Add(screen);
            return true;
        }

        public void Go(string url)
        {
            var ui = SynchronizationContext.Current ?? new SynchronizationContext();
            Task.Run(() => {
                string html;
                try { html = new WebClient { Encoding = Encoding.UTF8 }.DownloadString(url); }
                catch (System.Exception ex) { html = "<html><head><title>Navigation failed</title></head><body>" + WebUtility.HtmlEncode(ex.Message) + "</body></html>"; }
                ui.Post(_ => { OuterHTML = html; LoadFinished?.Invoke(this, new LoadFinishedEventArgs(url)); }, null);
            });
        }

        public string Title { get => Regex.Match(page, "<title>(.*?)</title>", RegexOptions.IgnoreCase | RegexOptions.Singleline).Groups[1].Value; set { } }
        public string InnerHTML {
            get { var body = Regex.Match(page, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase | RegexOptions.Singleline); return body.Success ? body.Groups[1].Value : page; }
            // The setter ignores its value here, whereas a real DOM replaces the body's contents
            // with the given markup.
            set { } }
        public string InnerText { get => WebUtility.HtmlDecode(Regex.Replace(InnerHTML, "<[^>]*>", "")).Trim(); set { } }
        public string OuterHTML { get => page; set { page = value; if (screen != null) screen.Text = InnerText; } }
        public IDocument Document => this;
        public INavigation Navigation => this;
        public IElement Body => this;
        public IElement DocumentElement => this;
        public IDocument Owner => this;
        public bool Initialized => true;
        public event LoadFinishedEventHandler LoadFinished;

        // IWebBrowser: the rest
        public void Activate() { }
        public void Deactivate() { }
        /// <summary>
        /// No script runs here; a real browser engine executes the given script in the page.
        /// </summary>
        public void ExecuteScript(string script) { }
        public void FocusIn(FocusOption focus) { }
        public void FocusOut() { }
        public void Render(byte[] data) { }
        public void Render(string html) { }
        public void Render(string html, string uri, string contentType) { }
        public void Resize(int width, int height) { }
        public void Shutdown() { }
        public bool Offline { get; set; }
        public IWindow Window => null;
        public event AlertEventHandler Alert;
        public event ContextMenuEventHandler ContextMenuShown;
        public event CreateNewWindowEventHandler CreateNewWindow;
        event EventHandler IWebBrowser.Focus { add { } remove { } }
        public event NodeEventHandler KeyDown, KeyPress, KeyUp, MouseClick, MouseDoubleClick, MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
        public event LoadCommitedEventHandler LoadCommited;
        public event LoadStartedEventHandler LoadStarted;
        public event NavigationRequestedEventHandler NavigationRequested;
        public event ProgressChangedEventHandler ProgressChanged;
        public event SecurityChangedEventHandler SecurityChanged;
        public event StatusChangedEventHandler StatusChanged;

        // INavigation: the rest
        public bool Back() => false;
        public bool Forward() => false;
        public void Go(int index) { }
        public void Go(int index, bool relative) { }
        public void Go(string url, LoadFlags flags) => Go(url);
        public void Home() { }
        public void Reload() { }
        public void Reload(ReloadOption option) { }
        public void Stop() { }
        public bool CanGoBack => false;
        public bool CanGoForward => false;
        public int HistoryCount => 0;

        // IDocument: the rest
        public IAttribute CreateAttribute(string name) => null;
        /// <summary>
        /// No DOM tree is built: creation and lookup members return null here, whereas a real
        /// document returns elements and collections from the loaded page.
        /// </summary>
        public IElement CreateElement(string tagName) => null;
        public IElement GetElement(int x, int y) => null;
        public IElement GetElementById(string id) => null;
        public IElementCollection GetElementsByTagName(string id) => null;
        public string InvokeScript(string script) => null;
        public void Write(string text) { }
        public IElement Active => null;
        public string ActiveLinkColor { get; set; }
        public IElementCollection Anchors => null;
        public IElementCollection Applets => null;
        public string BackColor { get; set; }
        public string Background { get; set; }
        public string Charset { get; set; }
        public string Cookie { get; set; }
        public IDocumentType DocType => null;
        public string Domain => null;
        public string ForeColor { get; set; }
        public IElementCollection Forms => null;
        public IElementCollection Images => null;
        public IDOMImplementation Implementation => null;
        public string LinkColor { get; set; }
        public IElementCollection Links => null;
        public IStylesheetList Stylesheets => null;
        public string Url => null;
        public string VisitedLinkColor { get; set; }
        public event EventHandler LoadStopped;

        // IElement: the rest
        public IElement AppendChild(IElement child) => null;
        public void Blur() { }
        void IElement.Focus() { }
        public string GetAttribute(string name) => null;
        public bool HasAttribute(string name) => false;
        public void ScrollIntoView(bool alignWithTop) { }
        public void SetAttribute(string name, string value) { }
        public IElementCollection All => null;
        public IElementCollection Children => null;
        public int ClientHeight => 0;
        public int ClientWidth => 0;
        public System.IO.Stream ContentStream => null;
        public bool Disabled { get; set; }
        public int OffsetHeight => 0;
        public int OffsetLeft => 0;
        public IElement OffsetParent => null;
        public int OffsetTop => 0;
        public int OffsetWidth => 0;
        public string OuterText { get; set; }
        public int ScrollHeight => 0;
        public int ScrollLeft { get; set; }
        public int ScrollTop { get; set; }
        public int ScrollWidth => 0;
        public string Style { get; set; }
        public int TabIndex { get; set; }
        public string TagName => null;

        // INode: the rest
        public INode AppendChild(INode child) => null;
        public void AttachEventHandler(string eventName, Delegate handler) { }
        public void AttachEventHandler(string eventName, EventHandler handler) { }
        public void DetachEventHandler(string eventName, Delegate handler) { }
        public void DetachEventHandler(string eventName, EventHandler handler) { }
        public void FireEvent(string eventName) { }
        public INode InsertBefore(INode newChild, INode refChild) => null;
        public INode RemoveChild(INode child) => null;
        public INode ReplaceChild(INode newChild, INode oldChild) => null;
        public IntPtr AccessibleObject => IntPtr.Zero;
        public IAttributeCollection Attributes => null;
        public INodeList ChildNodes => null;
        public INode FirstChild => null;
        public INode LastChild => null;
        public string LocalName => null;
        public INode Next => null;
        public INode Parent => null;
        public INode Previous => null;
        public NodeType Type => NodeType.Element;
        public string Value { get; set; }
        public event NodeEventHandler Click, DoubleClick, MouseOver, OnBlur, OnFocus;
    }
}
