/*
 * Holds a licence key row with a product code, an organisation code and description, and the key
 * itself; Required rejects null or empty values for three of the strings.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class SystemLicenceKeyView : SELDEVEX.baseView
    {
        [Required()]
	public int ID { get; set; } 
	[Required()]
	public string ProductCode { get; set; } 
	public string OrganisationDescription { get; set; } 
	[Required()]
	public string OrganisationCode { get; set; } 
	[Required()]
	public string LicenceKey { get; set; } 
    }
}
