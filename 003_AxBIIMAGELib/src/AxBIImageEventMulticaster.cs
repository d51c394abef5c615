namespace AxBIIMAGELib
{
    /// <summary>
    /// The sink AxBIImage registers on the control's _DBIImageEvents connection point in
    /// CreateSink. The control raises no events, so there is nothing to forward to the parent.
    /// </summary>
    public class AxBIImageEventMulticaster : BIIMAGELib._DBIImageEvents
    {
        private readonly AxBIImage parent;

        public AxBIImageEventMulticaster(AxBIImage parent)
        {
            this.parent = parent;
        }
    }
}
