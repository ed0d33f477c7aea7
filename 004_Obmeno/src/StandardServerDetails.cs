namespace Obmeno
{
    /// <summary>
    /// The horizontal layout of the server login panel: the base class's own layout, as
    /// VerticalServerDetails is its vertical one.
    /// </summary>
    public class StandardServerDetails : BaseServerDetails
    {
    }
}
