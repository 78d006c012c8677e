/* Stand-in for the product's native code view assistant (AxtCallHandlerNET.dll), which can't be had: in Visual
   Studio it paints the code elements that 022's CvaEngine registers (end-of-line details, hotspots, branch lines,
   the right-hand margin) over the editor windows it is told to process. Nothing paints here: this plain stand-in
   takes each call and keeps the callbacks and the registered elements' count, so that CvaEngine runs. */
typedef int (*Callback)();
static int elements;
static Callback getXYfromLC, isLnInView, getLH, getHScroll;

/* 023's CallbackEngine hands over the callbacks through which the painter asks where a line and column stand. */
int InitializeHelpers(Callback getXYfromLCCallback, Callback isLnInViewCallback, Callback getLHCallback, Callback getHScrollCallback)
{
    getXYfromLC = getXYfromLCCallback; isLnInView = isLnInViewCallback; getLH = getLHCallback; getHScroll = getHScrollCallback;
    return 1;
}

void ProcessWindow(int hwnd) { (void)hwnd; }
void ReleaseAll(void) { elements = 0; }
void ProcessAll(void) { }
void IsEditingLine(int line) { (void)line; }
void WindowClosed(int hwnd) { (void)hwnd; }

int RegisterCodeElement(int hwnd, void *name, int nameLength, int startLine, int startCol, int endLine, int endCol)
{
    (void)hwnd; (void)name; (void)nameLength; (void)startLine; (void)startCol; (void)endLine; (void)endCol;
    return ++elements;
}

void InitOptions(void *fontName, int fontNameLength, int fontSize, int rhsCharPosition, int showRhs, int showHotspots,
                 int showEolDetails, int showBranchLines, int transparencyLevel, unsigned colorBk, unsigned colorEol,
                 unsigned colorHotspot)
{
    (void)fontName; (void)fontNameLength; (void)fontSize; (void)rhsCharPosition; (void)showRhs; (void)showHotspots;
    (void)showEolDetails; (void)showBranchLines; (void)transparencyLevel; (void)colorBk; (void)colorEol; (void)colorHotspot;
}

void ResetSettings(void *fontName, int fontNameLength, int fontSize, int rhsCharPosition, int showRhs, int showHotspots,
                   int showEolDetails, int showBranchLines, int transparencyLevel, unsigned colorBk, unsigned colorEol,
                   unsigned colorHotspot)
{
    InitOptions(fontName, fontNameLength, fontSize, rhsCharPosition, showRhs, showHotspots, showEolDetails,
                showBranchLines, transparencyLevel, colorBk, colorEol, colorHotspot);
}
