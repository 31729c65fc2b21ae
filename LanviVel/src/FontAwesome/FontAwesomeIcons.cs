namespace FontAwesome
{
    /// <summary>
    /// Glyphs of the Font Awesome icon font (the FontAwesomeRegular/Thin/Solid resources name the
    /// font); each constant is the glyph's character, for a label or button in that font.
    /// </summary>
    public static class FontAwesomeIcons
    {
        public const string Cog = "\uf013";
        public const string DollarSign = "\uf155";
        public const string Receipt = "\uf543";
    }
}
