namespace AxWBOCXLib
{
    /// <summary>
    /// Hosts the skinning ActiveX control (CLSID 6AC91CBD-DB47-406A-AF60-90F8150FA5B8) on a form.
    /// </summary>
    [System.Windows.Forms.AxHost.Clsid("{6ac91cbd-db47-406a-af60-90f8150fa5b8}")]
    public class AxWbocx : System.Windows.Forms.AxHost
    {
        public AxWbocx() : base("6ac91cbd-db47-406a-af60-90f8150fa5b8")
        {
        }
    }
}
