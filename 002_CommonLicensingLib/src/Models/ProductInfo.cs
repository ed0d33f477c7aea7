/*
 * Names a product by its code, display name and description.
 */
namespace CommonLicensing.Lib.Models
{
    public class ProductInfo
    {
        public string Code { get; set; }

        public string DisplayName { get; set; }

        public string Description { get; set; }
    }
}
