namespace Pelrazo.Classes
{
    /// <summary>
    /// The SIS area rule an element was made by, as ACHelper stores it in the element (kAreaType).
    /// </summary>
    public enum AreaType
    {
        None,
        BRA,
        BTA,
        NTA
    }
}
