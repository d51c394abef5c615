/*
 * Wraps an ActiveX control for Windows Forms. Each public method checks that the control's COM
 * interface is available, then forwards its arguments unchanged to the method of the same name on
 * that interface and returns whatever that method returns. AxHost drives the lifecycle:
 * AttachInterfaces stores the interface in ocx, CreateSink connects an event multicaster to the
 * control's event interface and keeps the connection cookie, and DetachSink disconnects it. Until
 * ocx holds a non-null interface, every wrapper throws InvalidActiveXStateException naming the
 * method that was called. Values pass through as short, int, long, bool and string with no range
 * checks, and ref parameters carry the control's results back into the caller's variables.
 */
namespace AxBIIMAGELib
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// ClsidAttribute records the COM class identifier on the type, and DesignTimeVisible(true)
    /// lets the designer show the control. The same identifier is passed to the base constructor
    /// below, so if one changes the other must change with it.
    /// </summary>
    [AxHost.ClsidAttribute("{b6107149-7c76-4303-a879-94278d8dff22}"), DesignTimeVisible(true)]
    public class AxBIImage : AxHost
    {
        /// <summary>
        /// The typed COM interface of the hosted control. It is null until AttachInterfaces
        /// succeeds. Every wrapper tests it before forwarding, so a call made too early, or after a
        /// failed cast, raises InvalidActiveXStateException rather than NullReferenceException.
        /// </summary>
        private BIIMAGELib._DBIImage ocx;
        /// <summary>
        /// The object that receives events from the control's connection point. CreateSink creates
        /// it and this field holds it for as long as this wrapper exists.
        /// </summary>
        private AxBIImageEventMulticaster eventMulticaster;
        /// <summary>
        /// The connection handle returned when the multicaster is registered with the control.
        /// DetachSink uses it to disconnect. It stays null if either constructor call in CreateSink
        /// throws.
        /// </summary>
        private ConnectionPointCookie cookie;

        /// <summary>
        /// AxHost uses the string passed to it as the identifier of the class to create. It matches
        /// the ClsidAttribute on this class.
        /// </summary>
        public AxBIImage() : base("b6107149-7c76-4303-a879-94278d8dff22")
        {
            // Registers AboutBox as the handler AxHost runs for its About box command. AboutBox
            // checks ocx first, so using the command before the control is attached throws
            // InvalidActiveXStateException.
            SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
        }

        /// <summary>
        /// Three values go in by value and three results come back through ref. C# requires l, a
        /// and b to be definitely assigned before the call, so callers usually set them to 0 first.
        /// Whatever the control writes replaces those starting values.
        /// </summary>
        public virtual void XYZtoLAB(short x, short y, short z, ref short l, ref short a, ref short b)
        {
            // ocx is null before AxHost has run AttachInterfaces, or after that method caught an
            // exception. Forwarding would then fail, so the wrapper throws instead.
            if (ocx == null)
            {
                // The exception carries the method name and MethodInvoke as the kind of access, so
                // the message says which member was called on a control that is not ready.
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoLAB(x, y, z, ref l, ref a, ref b);
        }

        /// <summary>
        /// Here _r, _g and _b are the outputs and b is the third input. The underscores keep the
        /// ref output apart from the input of the same name, so mixing up b and _b at a call site
        /// turns an input into a result slot.
        /// </summary>
        public virtual void LABtoRGB(short l, short a, short b, ref short _r, ref short _g, ref short _b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoRGB(l, a, b, ref _r, ref _g, ref _b);
        }

        /// <summary>
        /// The signature narrows every argument to short, so a caller holding int values must cast.
        /// For example, (short)300 stays 300, but an unchecked cast of 40000 wraps to -25536 before
        /// the control sees it.
        /// </summary>
        public virtual void LABtoYIQ(short l, short a, short b, ref short y, ref short i, ref short q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoYIQ(l, a, b, ref y, ref i, ref q);
        }

        /// <summary>
        /// Like every wrapper here this method is virtual. ocx is private, so an override can reach
        /// the control only through base, and the null guard still runs on that path.
        /// </summary>
        public virtual void LABtoYUV(short l, short a, short b, ref short y, ref short u, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoYUV(l, a, b, ref y, ref u, ref v);
        }

        /// <summary>
        /// The wrapper never reads or writes c, m or y itself. If the control leaves one of them
        /// unwritten, the caller's variable keeps the value it had before the call.
        /// </summary>
        public virtual void LABtoCMY(short l, short a, short b, ref short c, ref short m, ref short y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoCMY(l, a, b, ref c, ref m, ref y);
        }

        /// <summary>
        /// Three inputs yield four outputs, so the caller supplies four assigned ref locals: c, m,
        /// y and k.
        /// </summary>
        public virtual void LABtoCMYK(short l, short a, short b, ref short c, ref short m, ref short y, ref short k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoCMYK(l, a, b, ref c, ref m, ref y, ref k);
        }

        public virtual void LABtoHSV(short l, short a, short b, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                // nameof keeps the reported name in step if this wrapper is renamed, unlike a
                // hand-typed string.
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoHSV(l, a, b, ref h, ref s, ref v);
        }

        /// <summary>
        /// l, a and b are forwarded exactly as received. This class does no clamping or rounding,
        /// so any range rules belong to the control.
        /// </summary>
        public virtual void LABtoHSI(short l, short a, short b, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoHSI(l, a, b, ref h, ref s, ref i);
        }

        /// <summary>
        /// Pairs with XYZtoLAB. A round trip through both methods calls into the control twice, and
        /// each call is guarded separately.
        /// </summary>
        public virtual void LABtoXYZ(short l, short a, short b, ref short x, ref short y, ref short z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(LABtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.LABtoXYZ(l, a, b, ref x, ref y, ref z);
        }

        /// <summary>
        /// Handles are passed and returned as 64-bit long. The wrapper does not validate hDib or
        /// hParent and does not free the returned value. Any ownership rule is set by the control,
        /// and bShowProgress goes through as a plain bool.
        /// </summary>
        public virtual long ConvertDIBColorSpace(long hDib, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ConvertDIBColorSpace), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ConvertDIBColorSpace(hDib, nFormatSrc, nFormatDest, bShowProgress, hParent);
        }

        /// <summary>
        /// Each buffer argument is a reference to one short, with a separate size count. The
        /// wrapper forwards all three unchanged and never compares size with anything. Whether size
        /// matches the memory behind bufferSrc and bufferDest is left to the caller and the
        /// control. The int result is returned untouched.
        /// </summary>
        public virtual int ConvertColorSpace(ref short bufferSrc, ref short bufferDest, int size, short nFormatSrc, short nFormatDest, bool bShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ConvertColorSpace), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ConvertColorSpace(ref bufferSrc, ref bufferDest, size, nFormatSrc, nFormatDest, bShowProgress, hParent);
        }

        /// <summary>
        /// Mixes value inputs with two ref slots, filterBuf and error, which the control may read
        /// or write. COM interop marshals fileName from a .NET string. The long result is returned
        /// exactly as the control produced it.
        /// </summary>
        public virtual long ColorConvolution(long dib, bool undo, bool psychovisual, short filter, short size, string fileName, ref short filterBuf, ref short error, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ColorConvolution), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ColorConvolution(dib, undo, psychovisual, filter, size, fileName, ref filterBuf, ref error, iShowProgress, hParent);
        }

        /// <summary>
        /// The dither wrappers share this shape: a long handle and a short count go in and a long
        /// comes out. This class does not check nBitCount's range.
        /// </summary>
        public virtual long DitherFS4(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherFS4), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherFS4(hDib, nBitCount);
        }

        /// <summary>
        /// Each wrapper builds its own exception rather than calling a shared helper. A missing
        /// control is therefore reported under the name DitherJJN.
        /// </summary>
        public virtual long DitherJJN(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherJJN), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherJJN(hDib, nBitCount);
        }

        /// <summary>
        /// hDib is passed by value, so nothing here can change the caller's handle variable. Only
        /// the returned long carries the control's answer.
        /// </summary>
        public virtual long DitherSmooth(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherSmooth), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherSmooth(hDib, nBitCount);
        }

        /// <summary>
        /// The same guard-then-forward body as the other dither wrappers. Only the target member on
        /// ocx differs.
        /// </summary>
        public virtual long DitherSharp(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherSharp), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherSharp(hDib, nBitCount);
        }

        /// <summary>
        /// Arguments go through in declared order. hue, saturation, intensity, min and max are all
        /// short, so the compiler cannot catch two of them swapped at a call site. Named arguments
        /// protect against that.
        /// </summary>
        public virtual long ColorHueSaturation(long hDib, short hue, short saturation, short intensity, short min, short max, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ColorHueSaturation), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ColorHueSaturation(hDib, hue, saturation, intensity, min, max, iShowProgress, hParent);
        }

        /// <summary>
        /// iShowProgress is a short here, unlike the bool bShowProgress taken by
        /// ConvertDIBColorSpace, so callers pass a number rather than true or false.
        /// </summary>
        public virtual long ColorCMYKLevels(long hDib, short cyan, short magenta, short yellow, short black, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ColorCMYKLevels), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ColorCMYKLevels(hDib, cyan, magenta, yellow, black, iShowProgress, hParent);
        }

        /// <summary>
        /// The smallest of the image wrappers: a handle, a progress value and a parent handle go
        /// in, and a long comes out.
        /// </summary>
        public virtual long Desaturate(long hDib, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(Desaturate), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.Desaturate(hDib, iShowProgress, hParent);
        }

        /// <summary>
        /// Twelve parameters are forwarded in declared order. The triples red/green/blue,
        /// intRed/intGreen/intBlue and hue/saturation/intensity are all short, so argument position
        /// is the only thing that tells them apart.
        /// </summary>
        public virtual long ReplaceColor(long hDib, short red, short green, short blue, short intRed, short intGreen, short intBlue, short hue, short saturation, short intensity, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ReplaceColor), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ReplaceColor(hDib, red, green, blue, intRed, intGreen, intBlue, hue, saturation, intensity, iShowProgress, hParent);
        }

        /// <summary>
        /// Nothing here translates failures inside the control. There is no try around the call, so
        /// any exception from the COM call reaches the caller unchanged.
        /// </summary>
        public virtual long DitherStucki(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherStucki), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherStucki(hDib, nBitCount);
        }

        /// <summary>
        /// The result is only returned, never stored, so a caller that discards it loses what the
        /// control handed back.
        /// </summary>
        public virtual long DitherBurkes(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherBurkes), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherBurkes(hDib, nBitCount);
        }

        /// <summary>
        /// The handle comes first and the bit count second, the same order as the other dither
        /// wrappers.
        /// </summary>
        public virtual long DitherSierra(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherSierra), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherSierra(hDib, nBitCount);
        }

        public virtual long DitherSA(long hDib, short nBitCount)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherSA), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherSA(hDib, nBitCount);
        }

        /// <summary>
        /// Each channel takes one short. Values above 32767 cannot be expressed; for example, an
        /// int 33000 cast unchecked arrives as -32536.
        /// </summary>
        public virtual long GammaCorrection(long hDib, short red, short green, short blue, short iShowProgress, long hParent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(GammaCorrection), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GammaCorrection(hDib, red, green, blue, iShowProgress, hParent);
        }

        /// <summary>
        /// Unlike GammaCorrection and Desaturate, this method takes no hParent and takes the dialog
        /// choice as a bool. The long result is forwarded as is.
        /// </summary>
        public virtual long ColorBrightnessContrast(long dib, short brightness, short contrast, bool bShowDialog)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(ColorBrightnessContrast), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ColorBrightnessContrast(dib, brightness, contrast, bShowDialog);
        }

        /// <summary>
        /// Takes nMatrix where the other dither wrappers take nBitCount. Both are short, so passing
        /// a bit count here compiles but is forwarded as nMatrix.
        /// </summary>
        public virtual long DitherOrdered(long hDib, short nMatrix)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(DitherOrdered), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.DitherOrdered(hDib, nMatrix);
        }

        /// <summary>
        /// The string comes straight from the control. The wrapper does no caching, so each call
        /// goes to the control again.
        /// </summary>
        public virtual string GetBiImageVersion()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(GetBiImageVersion), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetBiImageVersion();
        }

        /// <summary>
        /// Four handle slots come back through ref long and a short is returned. C# ref needs all
        /// four locals assigned before the call, and any slot the control leaves unwritten keeps
        /// its starting value.
        /// </summary>
        public virtual short SplitColorChannels(long hDib, ref long hDibRed, ref long hDibGreen, ref long hDibBlue, ref long hDibBlack, short iFormat)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(SplitColorChannels), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.SplitColorChannels(hDib, ref hDibRed, ref hDibGreen, ref hDibBlue, ref hDibBlack, iFormat);
        }

        /// <summary>
        /// Also reached through the delegate registered in the constructor. The null guard applies
        /// on both paths.
        /// </summary>
        public virtual void AboutBox()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(AboutBox), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.AboutBox();
        }

        /// <summary>
        /// Three in and three out like the LAB group, but here l, a and b are outputs, whereas in
        /// LABtoRGB they are inputs.
        /// </summary>
        public virtual void CMYtoLAB(short c, short m, short y, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoLAB(c, m, y, ref l, ref a, ref b);
        }

        /// <summary>
        /// Four inputs and three outputs, the reverse of RGBtoCMYK's shape.
        /// </summary>
        public virtual void CMYKtoRGB(short c, short m, short y, short k, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoRGB(c, m, y, k, ref r, ref g, ref b);
        }

        /// <summary>
        /// The outputs carry underscores because y is already an input name. _y is the first
        /// output, not the third input.
        /// </summary>
        public virtual void CMYKtoYIQ(short c, short m, short y, short k, ref short _y, ref short _i, ref short _q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoYIQ(c, m, y, k, ref _y, ref _i, ref _q);
        }

        public virtual void CMYKtoYUV(short c, short m, short y, short k, ref short _y, ref short _u, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoYUV(c, m, y, k, ref _y, ref _u, ref _v);
        }

        /// <summary>
        /// Inputs are copied by value before the call. The same variables can therefore be passed
        /// as inputs and as ref outputs, for example CMYKtoCMY(c, m, y, k, ref c, ref m, ref y).
        /// </summary>
        public virtual void CMYKtoCMY(short c, short m, short y, short k, ref short _c, ref short _m, ref short _y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoCMY(c, m, y, k, ref _c, ref _m, ref _y);
        }

        public virtual void CMYKtoHSV(short c, short m, short y, short k, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoHSV(c, m, y, k, ref h, ref s, ref v);
        }

        /// <summary>
        /// All four inputs are forwarded even if the control ignores one. The wrapper has no
        /// knowledge of the values' meaning.
        /// </summary>
        public virtual void CMYKtoHSI(short c, short m, short y, short k, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoHSI(c, m, y, k, ref h, ref s, ref i);
        }

        /// <summary>
        /// _x, _y and _z are the outputs. The underscore on _y keeps it apart from the y input.
        /// </summary>
        public virtual void CMYKtoXYZ(short c, short m, short y, short k, ref short _x, ref short _y, ref short _z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoXYZ(c, m, y, k, ref _x, ref _y, ref _z);
        }

        public virtual void CMYKtoLAB(short c, short m, short y, short k, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYKtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYKtoLAB(c, m, y, k, ref l, ref a, ref b);
        }

        /// <summary>
        /// h, s and v are inputs here, but in RGBtoHSV the same names are outputs. The method
        /// called decides the direction, not the parameter names.
        /// </summary>
        public virtual void HSVtoRGB(short h, short s, short v, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoRGB(h, s, v, ref r, ref g, ref b);
        }

        public virtual void HSVtoYIQ(short h, short s, short v, ref short y, ref short i, ref short q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoYIQ(h, s, v, ref y, ref i, ref q);
        }

        /// <summary>
        /// _y, _u and _v are outputs. _v is distinct from the v input, so passing ref v as the last
        /// argument would overwrite the caller's input variable.
        /// </summary>
        public virtual void HSVtoYUV(short h, short s, short v, ref short _y, ref short _u, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoYUV(h, s, v, ref _y, ref _u, ref _v);
        }

        public virtual void HSVtoCMY(short h, short s, short v, ref short c, ref short m, ref short y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoCMY(h, s, v, ref c, ref m, ref y);
        }

        /// <summary>
        /// Three inputs and four ref outputs, c, m, y and k. All four must be assigned before
        /// calling.
        /// </summary>
        public virtual void HSVtoCMYK(short h, short s, short v, ref short c, ref short m, ref short y, ref short k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoCMYK(h, s, v, ref c, ref m, ref y, ref k);
        }

        /// <summary>
        /// _h, _s and _i are outputs and h, s and v are inputs. The underscores only separate names
        /// that would otherwise clash.
        /// </summary>
        public virtual void HSVtoHSI(short h, short s, short v, ref short _h, ref short _s, ref short _i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoHSI(h, s, v, ref _h, ref _s, ref _i);
        }

        public virtual void HSVtoXYZ(short h, short s, short v, ref short x, ref short y, ref short z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoXYZ(h, s, v, ref x, ref y, ref z);
        }

        public virtual void HSVtoLAB(short h, short s, short v, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSVtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSVtoLAB(h, s, v, ref l, ref a, ref b);
        }

        /// <summary>
        /// Inputs are h, s and i. The guard and forwarding match every other three-in, three-out
        /// conversion wrapper.
        /// </summary>
        public virtual void HSItoRGB(short h, short s, short i, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoRGB(h, s, i, ref r, ref g, ref b);
        }

        /// <summary>
        /// _i is an output and i is an input. Both are short, so a swapped argument still compiles.
        /// </summary>
        public virtual void HSItoYIQ(short h, short s, short i, ref short _y, ref short _i, ref short _q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoYIQ(h, s, i, ref _y, ref _i, ref _q);
        }

        public virtual void HSItoYUV(short h, short s, short i, ref short y, ref short u, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoYUV(h, s, i, ref y, ref u, ref v);
        }

        public virtual void HSItoCMY(short h, short s, short i, ref short c, ref short m, ref short y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoCMY(h, s, i, ref c, ref m, ref y);
        }

        public virtual void HSItoCMYK(short h, short s, short i, ref short c, ref short m, ref short y, ref short k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoCMYK(h, s, i, ref c, ref m, ref y, ref k);
        }

        /// <summary>
        /// Outputs _h, _s and _v mirror the inputs h, s and i. Reusing the input variables as
        /// outputs is allowed because the inputs were already copied.
        /// </summary>
        public virtual void HSItoHSV(short h, short s, short i, ref short _h, ref short _s, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoHSV(h, s, i, ref _h, ref _s, ref _v);
        }

        public virtual void HSItoXYZ(short h, short s, short i, ref short x, ref short y, ref short z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoXYZ(h, s, i, ref x, ref y, ref z);
        }

        public virtual void HSItoLAB(short h, short s, short i, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(HSItoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.HSItoLAB(h, s, i, ref l, ref a, ref b);
        }

        /// <summary>
        /// x, y and z go in and r, g and b come out. None are adjusted here.
        /// </summary>
        public virtual void XYZtoRGB(short x, short y, short z, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoRGB(x, y, z, ref r, ref g, ref b);
        }

        /// <summary>
        /// _y is an output and y is an input. Keep the underscore when editing the call to ocx.
        /// </summary>
        public virtual void XYZtoYIQ(short x, short y, short z, ref short _y, ref short _i, ref short _q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoYIQ(x, y, z, ref _y, ref _i, ref _q);
        }

        public virtual void XYZtoYUV(short x, short y, short z, ref short _y, ref short _u, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoYUV(x, y, z, ref _y, ref _u, ref _v);
        }

        public virtual void XYZtoCMY(short x, short y, short z, ref short _c, ref short _m, ref short _y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoCMY(x, y, z, ref _c, ref _m, ref _y);
        }

        /// <summary>
        /// Four outputs, each with an underscore. All four ref locals must be definitely assigned
        /// before the call.
        /// </summary>
        public virtual void XYZtoCMYK(short x, short y, short z, ref short _c, ref short _m, ref short _y, ref short _k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoCMYK(x, y, z, ref _c, ref _m, ref _y, ref _k);
        }

        public virtual void XYZtoHSV(short x, short y, short z, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoHSV(x, y, z, ref h, ref s, ref v);
        }

        public virtual void XYZtoHSI(short x, short y, short z, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(XYZtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.XYZtoHSI(x, y, z, ref h, ref s, ref i);
        }

        /// <summary>
        /// For example, with short y=0, i=0, q=0, the call RGBtoYIQ(255, 0, 0, ref y, ref i, ref q)
        /// needs no cast because the literals fit in short. Afterwards y, i and q hold whatever the
        /// control wrote.
        /// </summary>
        public virtual void RGBtoYIQ(short r, short g, short b, ref short y, ref short i, ref short q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoYIQ(r, g, b, ref y, ref i, ref q);
        }

        public virtual void RGBtoCMY(short r, short g, short b, ref short c, ref short m, ref short y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoCMY(r, g, b, ref c, ref m, ref y);
        }

        /// <summary>
        /// Three inputs give four outputs, the reverse of CMYKtoRGB.
        /// </summary>
        public virtual void RGBtoCMYK(short r, short g, short b, ref short c, ref short m, ref short y, ref short k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoCMYK(r, g, b, ref c, ref m, ref y, ref k);
        }

        /// <summary>
        /// Takes no arguments and returns the control's int unchanged. Each AxBIImage instance has
        /// its own ocx, so the value comes only from the control behind this instance.
        /// </summary>
        public virtual int GetLastColorConvertError()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(GetLastColorConvertError), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.GetLastColorConvertError();
        }

        public virtual void RGBtoHSI(short r, short g, short b, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoHSI(r, g, b, ref h, ref s, ref i);
        }

        public virtual void RGBtoXYZ(short r, short g, short b, ref short x, ref short y, ref short z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoXYZ(r, g, b, ref x, ref y, ref z);
        }

        /// <summary>
        /// _l, _a and _b are the outputs and b is the blue input. Only the underscore tells _b
        /// apart from b.
        /// </summary>
        public virtual void RGBtoLAB(short r, short g, short b, ref short _l, ref short _a, ref short _b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoLAB(r, g, b, ref _l, ref _a, ref _b);
        }

        public virtual void RGBtoYUV(short r, short g, short b, ref short y, ref short u, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoYUV(r, g, b, ref y, ref u, ref v);
        }

        public virtual void RGBtoHSV(short r, short g, short b, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(RGBtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.RGBtoHSV(r, g, b, ref h, ref s, ref v);
        }

        /// <summary>
        /// One of the YIQ-source wrappers. The guard and forwarding are identical to the rest.
        /// </summary>
        public virtual void YIQtoRGB(short y, short i, short q, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoRGB(y, i, q, ref r, ref g, ref b);
        }

        /// <summary>
        /// _y, _u and _v are outputs. The underscore on _y keeps it apart from the input y.
        /// </summary>
        public virtual void YIQtoYUV(short y, short i, short q, ref short _y, ref short _u, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoYUV(y, i, q, ref _y, ref _u, ref _v);
        }

        public virtual void YIQtoCMY(short y, short i, short q, ref short _c, ref short _m, ref short _y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoCMY(y, i, q, ref _c, ref _m, ref _y);
        }

        public virtual void YIQtoCMYK(short y, short i, short q, ref short _c, ref short _m, ref short _y, ref short _k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoCMYK(y, i, q, ref _c, ref _m, ref _y, ref _k);
        }

        public virtual void YIQtoHSV(short y, short i, short q, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoHSV(y, i, q, ref h, ref s, ref v);
        }

        public virtual void YIQtoHSI(short y, short i, short q, ref short _h, ref short _s, ref short _i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoHSI(y, i, q, ref _h, ref _s, ref _i);
        }

        public virtual void YIQtoXYZ(short y, short i, short q, ref short _x, ref short _y, ref short _z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoXYZ(y, i, q, ref _x, ref _y, ref _z);
        }

        public virtual void YIQtoLAB(short y, short i, short q, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YIQtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YIQtoLAB(y, i, q, ref l, ref a, ref b);
        }

        /// <summary>
        /// Inputs y, u and v go in and r, g and b come out through ref.
        /// </summary>
        public virtual void YUVtoRGB(short y, short u, short v, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoRGB(y, u, v, ref r, ref g, ref b);
        }

        public virtual void YUVtoYIQ(short y, short u, short v, ref short _y, ref short _i, ref short _q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoYIQ(y, u, v, ref _y, ref _i, ref _q);
        }

        public virtual void YUVtoCMY(short y, short u, short v, ref short _c, ref short _m, ref short _y)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoCMY), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoCMY(y, u, v, ref _c, ref _m, ref _y);
        }

        public virtual void YUVtoCMYK(short y, short u, short v, ref short _c, ref short _m, ref short _y, ref short _k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoCMYK(y, u, v, ref _c, ref _m, ref _y, ref _k);
        }

        /// <summary>
        /// _v is an output distinct from the v input.
        /// </summary>
        public virtual void YUVtoHSV(short y, short u, short v, ref short _h, ref short _s, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoHSV(y, u, v, ref _h, ref _s, ref _v);
        }

        public virtual void YUVtoHSI(short y, short u, short v, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoHSI(y, u, v, ref h, ref s, ref i);
        }

        public virtual void YUVtoXYZ(short y, short u, short v, ref short _x, ref short _y, ref short _z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoXYZ(y, u, v, ref _x, ref _y, ref _z);
        }

        public virtual void YUVtoLAB(short y, short u, short v, ref short l, ref short a, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(YUVtoLAB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.YUVtoLAB(y, u, v, ref l, ref a, ref b);
        }

        /// <summary>
        /// Three inputs and three ref outputs. Nothing here validates the inputs.
        /// </summary>
        public virtual void CMYtoRGB(short c, short m, short y, ref short r, ref short g, ref short b)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoRGB), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoRGB(c, m, y, ref r, ref g, ref b);
        }

        public virtual void CMYtoYIQ(short c, short m, short y, ref short _y, ref short _i, ref short _q)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoYIQ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoYIQ(c, m, y, ref _y, ref _i, ref _q);
        }

        public virtual void CMYtoYUV(short c, short m, short y, ref short _y, ref short _u, ref short _v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoYUV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoYUV(c, m, y, ref _y, ref _u, ref _v);
        }

        /// <summary>
        /// Three inputs and four outputs, _c, _m, _y and _k. Inputs and outputs may name the same
        /// variables because the inputs are copied first.
        /// </summary>
        public virtual void CMYtoCMYK(short c, short m, short y, ref short _c, ref short _m, ref short _y, ref short _k)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoCMYK), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoCMYK(c, m, y, ref _c, ref _m, ref _y, ref _k);
        }

        public virtual void CMYtoHSV(short c, short m, short y, ref short h, ref short s, ref short v)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoHSV), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoHSV(c, m, y, ref h, ref s, ref v);
        }

        public virtual void CMYtoHSI(short c, short m, short y, ref short h, ref short s, ref short i)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoHSI), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoHSI(c, m, y, ref h, ref s, ref i);
        }

        /// <summary>
        /// The last of the conversion wrappers. It follows the same guard-then-forward rule as all
        /// the others.
        /// </summary>
        public virtual void CMYtoXYZ(short c, short m, short y, ref short _x, ref short _y, ref short _z)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(nameof(CMYtoXYZ), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.CMYtoXYZ(c, m, y, ref _x, ref _y, ref _z);
        }

        /// <summary>
        /// AxHost calls this when it connects the control's events. The multicaster is created
        /// first because ConnectionPointCookie needs it as the sink, registered against the
        /// _DBIImageEvents interface on ocx.
        /// </summary>
        protected override void CreateSink()
        {
            // If either constructor throws, the exception is dropped. cookie stays unset and no
            // events reach the multicaster, but the methods that forward to ocx keep working.
            try
            {
                eventMulticaster = new AxBIImageEventMulticaster(this);
                cookie = new ConnectionPointCookie(ocx, eventMulticaster,
                    typeof(BIIMAGELib._DBIImageEvents));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// AxHost calls this when it disconnects events. It ends the connection recorded in cookie.
        /// </summary>
        protected override void DetachSink()
        {
            // If CreateSink failed, cookie is null and Disconnect raises NullReferenceException.
            // The empty catch absorbs that and any COM error, so DetachSink itself never throws.
            try
            {
                cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// AxHost calls this once the control instance exists. GetOcx returns it as object, and the
        /// cast exposes the typed interface that the wrappers forward to.
        /// </summary>
        protected override void AttachInterfaces()
        {
            // A failed cast is dropped and ocx stays null. The failure then shows up later, as
            // InvalidActiveXStateException from the first wrapper called.
            try
            {
                ocx = (BIIMAGELib._DBIImage)GetOcx();
            }
            catch (Exception)
            {
            }
        }

    }
}
