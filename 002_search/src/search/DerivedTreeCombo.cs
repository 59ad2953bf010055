using AT.STO.UI.Win;


namespace Search
{
    /// <summary>
    /// Выпадающий список с деревом полей поиска
    /// </summary>
    class DerivedTreeCombo : DropDownCombo<DropDownTree, DropDownNode>
    {
    }
}
