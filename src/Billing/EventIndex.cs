/*
 * Holds one record's id, date, provider and medicaid values through plain get/set properties, and
 * keeps static lookup tables shared by every instance.
 */
namespace Billing {
public class EventIndex {
private int id;
private System.DateTime date;
private string provider;
private string medicaid;
public int Id {
get => id;
set => id = value;
}
public System.DateTime Date {
get => date;
set => date = value;
}
public string Provider {
get => provider;
set => provider = value;
}
public string Medicaid {
get => medicaid;
set => medicaid = value;
}
public static
void Add (System.DateTime date, string provider, string medicaid) {
}
public EventIndex() {
}
/// <summary>
/// Static int starting at zero, shared across all instances.
/// </summary>
private static int index = 0;
/// <summary>
/// Three-level lookup from a date through two string keys down to an int.
/// </summary>
private static System.Collections.Generic.Dictionary<System.DateTime, System.Collections.Generic.Dictionary<string, System.Collections.Generic.Dictionary<string, int>>> fullIndex = new System.Collections.Generic.Dictionary<System.DateTime, System.Collections.Generic.Dictionary<string, System.Collections.Generic.Dictionary<string, int>>>();
/// <summary>
/// Maps an int to a date paired with a string array.
/// </summary>
private static System.Collections.Generic.Dictionary<int, System.Collections.Generic.KeyValuePair<System.DateTime, string[]>> backIndex = new System.Collections.Generic.Dictionary<int, System.Collections.Generic.KeyValuePair<System.DateTime, string[]>>();
}
}
