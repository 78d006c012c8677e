/* Stand-in for Windows' ole32, which Mono asks for CoCreateInstance when code creates a [ComImport]
   class (new XClass()). There is no COM here: the call goes back to the managed handler that
   ComStandIns.Register hands in, which makes the stand-in class whose [Guid] is the CLSID. */
typedef int (*create_handler)(const void *clsid, const void *iid, void **ppv);

static create_handler handler;

void SetCoCreateInstanceHandler(create_handler fn)
{
    handler = fn;
}

int CoCreateInstance(const void *clsid, void *outer, unsigned int context, const void *iid, void **ppv)
{
    (void)outer;
    (void)context;
    *ppv = 0;
    if (!handler)
        return (int)0x80040154; /* REGDB_E_CLASSNOTREG */
    return handler(clsid, iid, ppv);
}
