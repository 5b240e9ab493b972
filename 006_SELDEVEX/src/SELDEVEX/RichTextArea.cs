namespace SELDEVEX
{
    /// <summary>
    /// Holds the id, name, value, height, prefix, read-only flag and required flag for a rich text
    /// area. It contains no logic.
    /// </summary>
    public class RichTextArea
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public string Value { get; set; }
        public int Height { get; set; }
        public string Prefix { get; set; }
        public bool ReadOnly { get; set; }
        public bool IsRequired { get; set; }
    }
}
