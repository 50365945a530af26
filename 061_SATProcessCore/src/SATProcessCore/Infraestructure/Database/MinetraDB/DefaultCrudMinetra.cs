namespace SATProcessCore.Infraestructure.Database.MinetraDB
{
    public class DefaultCrudMinetra
    {
    }
}
