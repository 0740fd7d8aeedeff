/*
 * Holds one selection handed between parts of the client: a schema table, a cube type, a checked
 * flag and the selected elements, with FirstItem null when none are held.
 */
namespace ReflexClient.Common
{
    public class claMessengerSelection
    {
        public eSchemaTable Id_Table { get; set; } = eSchemaTable.general;
        public eTypeCube TypeCube { get; set; } = eTypeCube.Aucun;
        public bool Checked { get; set; } = false;
        public ListOfElement ItemList { get; set; } = new ListOfElement();
        public claElement FirstItem => ItemList.Count > 0 ? ItemList[0] : null;
        public claMessengerSelection(eSchemaTable p_Id_Table = eSchemaTable.general, int p_IdElement = -1)
        {
            this.Id_Table = p_Id_Table;
            // Only non-negative ids are added, so the default -1 leaves the list empty.
            if (p_IdElement > -1) this.ItemList.Add(p_IdElement);
        }
    }
}
