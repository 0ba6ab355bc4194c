// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// Logins and database users: CREATE LOGIN ... WITH PASSWORD keeps a SQL login (its password's hash,
// default database and language) in master; CREATE USER ... FOR LOGIN maps it into the current
// database, and sp_addrolemember records a member of a fixed database role. A login the catalogue
// holds must give its password, and needs a user in the database it opens; any other login is taken
// as it comes, since the stand-in has no sa password. Permissions aren't checked: roles are recorded.
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    sealed partial class Session
    {
        static readonly string[] FixedRoles = { "db_owner", "db_accessadmin", "db_securityadmin", "db_ddladmin", "db_backupoperator",
            "db_datareader", "db_datawriter", "db_denydatareader", "db_denydatawriter" };

        string Logins => Catalog.LoginTable(DbName);

        /// <summary>
        /// An unsalted SHA-256 of the UTF-16 password, as hex; SQL Server keeps a salted hash.
        /// </summary>
        static string Hash(string password) => Convert.ToHexString(SHA256.HashData(Encoding.Unicode.GetBytes(password)));

        // LOGIN7's login, password and database: the database opened, and the login checked against it.
        public void SignIn(string login, string password, string database)
        {
            Login = login;
            Open(database);
            using var c = cn.CreateCommand();
            c.CommandText = "SELECT hash, dbname FROM " + Logins + " WHERE name = @n";
            c.Parameters.AddWithValue("@n", login);
            string hash = null, home = null;
            using (var r = c.ExecuteReader())
                if (r.Read()) { hash = r.GetString(0); home = r.GetString(1); }
            if (hash == null) return;
            if (hash != Hash(password)) throw new TsqlException(18456, "Login failed for user '" + login + "'.", 14, 1);
            if (string.IsNullOrEmpty(database) && Db.Names().Contains(home, StringComparer.OrdinalIgnoreCase)) Open(home);
            if (!DbName.Equals("master", StringComparison.OrdinalIgnoreCase) && Catalog.Scalar(cn, "SELECT 1 FROM __user WHERE login = @l", ("@l", login)) == null)
                throw new TsqlException(4060, "Cannot open database \"" + DbName + "\" requested by the login. The login failed.", 11, 1);
        }

        void CreateLogin(CreateLoginStatement st)
        {
            // Only a plain PASSWORD is taken; HASHED, MUST_CHANGE and the Windows, certificate and
            // key sources that SQL Server accepts are refused.
            if (!(st.Source is PasswordCreateLoginSource src) || src.Hashed || src.MustChange) throw NotSupported("CREATE LOGIN without a plain password");
            string name = st.Name.Value, database = "master", language = "us_english";
            foreach (var o in src.Options)
            {
                string value = (o as IdentifierPrincipalOption)?.Identifier.Value ?? (o as LiteralPrincipalOption)?.Value.Value;
                if (o.OptionKind == PrincipalOptionKind.DefaultDatabase && value != null) database = value;
                else if (o.OptionKind == PrincipalOptionKind.DefaultLanguage && value != null) language = value;
                else if (o.OptionKind != PrincipalOptionKind.CheckPolicy && o.OptionKind != PrincipalOptionKind.CheckExpiration)
                    throw NotSupported("CREATE LOGIN " + o.OptionKind.ToString().ToUpperInvariant());
            }
            if (Catalog.Scalar(cn, "SELECT 1 FROM " + Logins + " WHERE name = @n", ("@n", name)) != null)
                throw new TsqlException(15025, "The server principal '" + name + "' already exists.");
            Catalog.Exec(cn, "INSERT INTO " + Logins + " VALUES (@n, @h, @d, @l, @c)", ("@n", name),
                ("@h", Hash(Conv.ToText(Eval(src.Password, out var t), t) ?? "")), ("@d", database), ("@l", language), ("@c", Conv.DateText(DateTime.Now)));
        }

        void CreateUser(CreateUserStatement st)
        {
            // Only FOR LOGIN, or no login clause, is taken, with no WITH options; SQL Server also
            // accepts WITHOUT LOGIN and DEFAULT_SCHEMA.
            if (st.UserLoginOption != null && st.UserLoginOption.UserLoginOptionType != UserLoginOptionType.Login || st.UserOptions.Count > 0)
                throw NotSupported("CREATE USER other than FOR LOGIN");
            string name = st.Name.Value, login = st.UserLoginOption?.Identifier.Value ?? name;
            if (name.Equals("dbo", StringComparison.OrdinalIgnoreCase) || Catalog.Scalar(cn, "SELECT 1 FROM __user WHERE name = @n", ("@n", name)) != null)
                throw new TsqlException(15023, "User, group, or role '" + name + "' already exists in the current database.");
            if (Catalog.Scalar(cn, "SELECT 1 FROM " + Logins + " WHERE name = @n", ("@n", login)) == null)
                throw new TsqlException(15007, "'" + login + "' is not a valid login or you do not have permission.");
            if (Catalog.Scalar(cn, "SELECT 1 FROM __user WHERE login = @l", ("@l", login)) != null)
                throw new TsqlException(15063, "The login already has an account under a different user name.");
            Catalog.Exec(cn, "INSERT INTO __user VALUES (@n, @l, @c)", ("@n", name), ("@l", login), ("@c", Conv.DateText(DateTime.Now)));
        }

        // sp_addrolemember @rolename, @membername.
        void AddRoleMember(System.Collections.Generic.IList<ExecuteParameter> args)
        {
            string Arg(int i, string name) => args.Where((a, j) => a.Variable == null ? j == i : a.Variable.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                .Select(a => Conv.ToText(Eval(a.ParameterValue, out var t), t)).FirstOrDefault();
            string role = Arg(0, "@rolename"), member = Arg(1, "@membername");
            // Only fixed database roles are known; SQL Server also accepts roles made with CREATE
            // ROLE.
            if (role == null || !FixedRoles.Contains(role, StringComparer.OrdinalIgnoreCase))
                throw new TsqlException(15151, "Cannot alter the role '" + role + "', because it does not exist or you do not have permission.");
            if (member == null || Catalog.Scalar(cn, "SELECT 1 FROM __user WHERE name = @n", ("@n", member)) == null)
                throw new TsqlException(15410, "User or role '" + member + "' does not exist in this database.");
            Catalog.Exec(cn, "INSERT OR IGNORE INTO __role VALUES (@r, @m)", ("@r", role.ToLowerInvariant()), ("@m", member));
        }
    }
}
