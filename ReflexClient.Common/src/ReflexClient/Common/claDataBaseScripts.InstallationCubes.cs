/*
 * Holds two cube steps of the upgrade chain in LoadScript_Cubes_ChangementVersion. wt and wu
 * append strings from k.dai to vm in a fixed order; xj and vm.Add have the same effect, so the two
 * forms can be mixed freely.
 */
namespace ReflexClient.Common;

public partial class claDataBaseScripts
{
    private void wt()
    {
        string script;

        // wt appends five scripts, three through xj and then two through vm.Add, in this order.
        xj(k.dai(string.Empty, 63456));
        xj(k.dai(string.Empty, 59361));
        xj(k.dai(string.Empty, 60572));

        script = k.dai(string.Empty, 61385);
        vm.Add(script);

        script = k.dai(string.Empty, 58800);
        vm.Add(script);
    }

    private void wu()
    {
        string script;
        string suffix;

        xj(k.dai(string.Empty, 59943));
        xj(k.dai(string.Empty, 63395));

        xj(k.dai(string.Empty, 63418));
        xj(k.dai(string.Empty, 57783));

        xj(k.dai(string.Empty, 59864));
        xj(k.dai(string.Empty, 62963));

        xj(k.dai(string.Empty, 63401));
        // The TableCreatePrim calls come after the seven xj scripts and before the suffixed
        // scripts.
        TableCreatePrim(k.dai(string.Empty, 62499), 15);

        TableCreatePrim(k.dai(string.Empty, 59499), 15);
        // suffix is read once and added to the end of each of the next six scripts; the last three
        // scripts are added without it.
        suffix = k.dai(string.Empty, 57986);

        script = k.dai(string.Empty, 57945) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 63306) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 61057) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 60620) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 60629) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 62829) + suffix;
        vm.Add(script);

        script = k.dai(string.Empty, 59255);
        vm.Add(script);

        script = k.dai(string.Empty, 60556);
        vm.Add(script);

        script = k.dai(string.Empty, 61678);
        vm.Add(script);
    }
}
