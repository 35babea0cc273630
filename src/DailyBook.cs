/*
 * Business object on the Charges connection: the parameterless constructor creates a new record,
 * the Guid constructor fetches one, and the properties read or write mapped fields.
 */
using System;

using DBMapper;
using utils;

[ServerConnection("Charges")]
[CachedSize(500)]
public class DailyBook : BusinessObject
{
    public DailyBook()
    {
        create();
    }

    public DailyBook(Guid id)
    {
        fetch(id);
    }

    public Provider Practice { get { return (Provider)getMapObject("provider"); } }
    public string Name { get { return (string)getMapValue("name"); } set { setMapValue("name", value); } }

}
