/*
 * Envelope that every LightArrayMesMethod call parses server replies into; data stays raw text.
 */
namespace MesLib
{
    /// <summary>
    /// 返回的bean
    /// </summary>
    public class ReturnType
    {
        public int state { get; set; }//成功0/失败1
        public string message { get; set; }
        public string data { get; set; }
    }
}
