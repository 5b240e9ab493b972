/*
 * Holds four path strings: virtual, physical, error and message.
 */
namespace BrileDor.Models
{
    public class LogFilesViewModel
    {
        public string? PathVirtual { get; set; }
        public string? PathPhysical { get; set; }
        public string? PathError { get; set; }
        public string? PathMessage { get; set; }
    }
}
