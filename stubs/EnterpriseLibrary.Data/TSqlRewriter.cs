// Part of the stand-in for Enterprise Library's Data block: rewrites the T-SQL (SQL Server's dialect)
// that the program sends into MariaDB's dialect, one rule per construct, on the parse tree of
// Microsoft.SqlServer.TransactSql.ScriptDom. Text outside the rewritten constructs stays as written.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace Microsoft.Practices.EnterpriseLibrary.Data
{
    internal sealed class TSqlRewriter : TSqlFragmentVisitor
    {
        /// <summary>Key column and full-text indexed columns of a table (for CONTAINSTABLE).</summary>
        internal delegate Tuple<string, string[]> FullTextColumns(string table);

        readonly IList<TSqlParserToken> tokens;
        readonly FullTextColumns fullText;
        readonly Dictionary<int, List<TSqlFragment>> rules = new Dictionary<int, List<TSqlFragment>>();
        readonly HashSet<TSqlFragment> busy = new HashSet<TSqlFragment>();
        readonly Dictionary<string, DataTypeReference> declared = new Dictionary<string, DataTypeReference>(StringComparer.OrdinalIgnoreCase);
        bool compound;

        /// <summary>Parameters that carry a CONTAINS search condition (their values need <see cref="ToBooleanMode"/>).</summary>
        internal readonly HashSet<string> SearchParameters = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        internal string Result;

        internal TSqlRewriter(string tsql, FullTextColumns fullText)
        {
            IList<ParseError> errors;
            TSqlFragment script = new TSql160Parser(true).Parse(new StringReader(tsql), out errors);
            if (errors.Count > 0)
                throw new ArgumentException("T-SQL: " + errors[0].Message + " (line " + errors[0].Line + ")\n" + tsql);
            tokens = script.ScriptTokenStream;
            this.fullText = fullText;
            script.Accept(this);
            List<string> statements = new List<string>();
            foreach (TSqlBatch batch in ((TSqlScript)script).Batches)
                foreach (TSqlStatement statement in batch.Statements)
                    statements.Add(Statement(statement));
            string text = string.Join(";\n", statements.Where(s => s.Length > 0));
            // IF / ELSE / BEGIN...END exist in MariaDB only inside a compound statement.
            Result = compound ? "BEGIN NOT ATOMIC\n" + text + ";\nEND" : text;
        }

        /* Constructs rewritten inside statements: found once, rendered where they occur. */

        public override void Visit(TSqlFragment node)
        {
            if (IsRule(node))
            {
                List<TSqlFragment> list;
                if (!rules.TryGetValue(node.FirstTokenIndex, out list))
                    rules[node.FirstTokenIndex] = list = new List<TSqlFragment>();
                list.Add(node);
            }
        }

        static readonly string[] functions = { "ISNULL", "GETUTCDATE", "GETDATE", "SCOPE_IDENTITY", "DATEPART", "DATEDIFF", "OBJECTPROPERTYEX" };

        bool IsRule(TSqlFragment node)
        {
            FunctionCall call = node as FunctionCall;
            if (call != null) return functions.Contains(call.FunctionName.Value.ToUpperInvariant());
            BinaryExpression add = node as BinaryExpression;
            if (add != null) return add.BinaryExpressionType == BinaryExpressionType.Add && (IsText(add.FirstExpression) || IsText(add.SecondExpression));
            QuerySpecification query = node as QuerySpecification;
            if (query != null) return query.TopRowFilter != null;
            return node is ConvertCall || node is CastCall || node is WithCtesAndXmlNamespaces || node is FullTextTableReference;
        }

        string Rule(TSqlFragment node)
        {
            FunctionCall call = node as FunctionCall;
            if (call != null)
            {
                IList<ScalarExpression> p = call.Parameters;
                switch (call.FunctionName.Value.ToUpperInvariant())
                {
                    // IFNULL's result takes the wider type of its two arguments, whereas T-SQL's
                    // ISNULL takes the type of the first. A long replacement value is therefore
                    // not cut to the first argument's length here.
                    case "ISNULL": return "IFNULL(" + Render(p[0]) + ", " + Render(p[1]) + ")";
                    case "GETUTCDATE": return "UTC_TIMESTAMP(3)";
                    case "GETDATE": return "NOW(3)";
                    // LAST_INSERT_ID() is the connection's last generated id, kept after
                    // statements that insert nothing, and is a BIGINT UNSIGNED. SCOPE_IDENTITY()
                    // gives NULL when the scope has no insert and has type numeric(38,0).
                    case "SCOPE_IDENTITY": return "LAST_INSERT_ID()";
                    // DATEPART and DATEDIFF handle only the year, month and day parts and their
                    // short names. Any other part, such as quarter, week or hour, throws
                    // NotSupportedException here, where SQL Server accepts it.
                    case "DATEPART": return DatePart(Render(p[0]), Render(p[1]));
                    case "DATEDIFF": return DateDiff(Render(p[0]), Render(p[1]), Render(p[2]));
                    // Full-text indexes of MariaDB are kept up to date on each write: population is idle (0).
                    case "OBJECTPROPERTYEX":
                        // Any other property throws, whereas SQL Server's OBJECTPROPERTYEX answers
                        // many more.
                        StringLiteral property = p[1] as StringLiteral;
                        if (property != null && property.Value.Equals("TableFulltextPopulateStatus", StringComparison.OrdinalIgnoreCase)) return "0";
                        throw new NotSupportedException("OBJECTPROPERTYEX " + Render(p[1]));
                }
            }
            BinaryExpression add = node as BinaryExpression;
            // Only a + with a visible string operand (a literal, a cast to a character or binary
            // type, or such a + chain) becomes CONCAT. Two string columns or variables stay +,
            // which MariaDB evaluates as numeric addition.
            if (add != null) return "CONCAT(" + Render(add.FirstExpression) + ", " + Render(add.SecondExpression) + ")";
            ConvertCall convert = node as ConvertCall;
            if (convert != null) return Cast(convert.Parameter, convert.DataType);
            CastCall cast = node as CastCall;
            if (cast != null) return Cast(cast.Parameter, cast.DataType);
            QuerySpecification query = node as QuerySpecification;
            if (query != null) return Top(query);
            WithCtesAndXmlNamespaces with = node as WithCtesAndXmlNamespaces;
            if (with != null) return "WITH RECURSIVE" + Render(with.FirstTokenIndex + 1, with.LastTokenIndex);
            return ContainsTable((FullTextTableReference)node);
        }

        /// <summary>TOP n becomes LIMIT n; without ORDER BY the rows are taken in ROW_NUMBER()'s order, as SQL Server does.</summary>
        string Top(QuerySpecification query)
        {
            // TOP n PERCENT and WITH TIES are never checked: either way the query gets LIMIT n,
            // counted in rows.
            ScalarExpression count = query.TopRowFilter.Expression;
            while (count is ParenthesisExpression) count = ((ParenthesisExpression)count).Expression;
            string text = Render(query.FirstTokenIndex, query.LastTokenIndex, Range(query.TopRowFilter));
            if (query.OrderByClause == null)
            {
                FunctionCall rowNumber = query.SelectElements.OfType<SelectScalarExpression>().Select(e => e.Expression as FunctionCall)
                    .FirstOrDefault(f => f != null && f.OverClause != null && f.OverClause.OrderByClause != null);
                if (rowNumber != null) text += " " + Render(rowNumber.OverClause.OrderByClause);
            }
            return text + " LIMIT " + Render(count);
        }

        static string DatePart(string part, string date)
        {
            switch (part.ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": return "YEAR(" + date + ")";
                case "month": case "mm": case "m": return "MONTH(" + date + ")";
                case "day": case "dd": case "d": return "DAYOFMONTH(" + date + ")";
            }
            throw new NotSupportedException("DATEPART " + part);
        }

        /// <summary>T-SQL's DATEDIFF counts the boundaries crossed between the two dates.</summary>
        static string DateDiff(string part, string from, string to)
        {
            switch (part.ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": return "(YEAR(" + to + ") - YEAR(" + from + "))";
                case "month": case "mm": case "m": return "PERIOD_DIFF(EXTRACT(YEAR_MONTH FROM " + to + "), EXTRACT(YEAR_MONTH FROM " + from + "))";
                case "day": case "dd": case "d": return "DATEDIFF(" + to + ", " + from + ")";
            }
            throw new NotSupportedException("DATEDIFF " + part);
        }

        /// <summary>Expressions of a string or binary type, as far as the text shows.</summary>
        static bool IsText(ScalarExpression e)
        {
            while (e is ParenthesisExpression) e = ((ParenthesisExpression)e).Expression;
            if (e is StringLiteral || e is BinaryLiteral) return true;
            DataTypeReference type = e is CastCall ? ((CastCall)e).DataType : e is ConvertCall ? ((ConvertCall)e).DataType : null;
            if (type != null) return IsBinary(type) || IsCharacter(type);
            BinaryExpression add = e as BinaryExpression;
            return add != null && add.BinaryExpressionType == BinaryExpressionType.Add && (IsText(add.FirstExpression) || IsText(add.SecondExpression));
        }

        static SqlDataTypeOption Option(DataTypeReference type)
        {
            SqlDataTypeReference sql = type as SqlDataTypeReference;
            if (sql == null) throw new NotSupportedException("data type " + type.Name.BaseIdentifier.Value);
            return sql.SqlDataTypeOption;
        }

        static bool IsBinary(DataTypeReference type)
        {
            SqlDataTypeOption o = Option(type);
            return o == SqlDataTypeOption.Binary || o == SqlDataTypeOption.VarBinary || o == SqlDataTypeOption.Timestamp || o == SqlDataTypeOption.Rowversion;
        }

        static bool IsCharacter(DataTypeReference type)
        {
            SqlDataTypeOption o = Option(type);
            return o == SqlDataTypeOption.Char || o == SqlDataTypeOption.VarChar || o == SqlDataTypeOption.NChar || o == SqlDataTypeOption.NVarChar
                || o == SqlDataTypeOption.Text || o == SqlDataTypeOption.NText;
        }

        /// <summary>CAST / CONVERT with a T-SQL type. A number cast to binary gives its big-endian bytes (4 for
        /// VARBINARY, as T-SQL's int); binary to VARBINARY stays as it is; BINARY(n) pads or cuts to n bytes.</summary>
        string Cast(ScalarExpression value, DataTypeReference type)
        {
            string v = Render(value);
            IList<Literal> p = ((SqlDataTypeReference)type).Parameters;
            int n = p.Count > 0 && p[0].LiteralType == LiteralType.Integer ? int.Parse(p[0].Value) : 0;
            switch (Option(type))
            {
                // SIGNED is 64-bit, so a cast to INT or SMALLINT does not fail on a value outside
                // their range, as SQL Server does with an arithmetic overflow.
                case SqlDataTypeOption.BigInt: case SqlDataTypeOption.Int: case SqlDataTypeOption.SmallInt: return "CAST(" + v + " AS SIGNED)";
                // UNSIGNED keeps the number, so a cast of 5 to BIT gives 5 here but 1 in SQL
                // Server. A negative value wraps around, where SQL Server gives 1 for BIT or an
                // overflow error for TINYINT.
                case SqlDataTypeOption.TinyInt: case SqlDataTypeOption.Bit: return "CAST(" + v + " AS UNSIGNED)";
                case SqlDataTypeOption.Decimal: case SqlDataTypeOption.Numeric:
                    return "CAST(" + v + " AS DECIMAL(" + (p.Count == 0 ? "18" : string.Join(",", p.Select(l => l.Value))) + "))";
                case SqlDataTypeOption.Binary: case SqlDataTypeOption.VarBinary: case SqlDataTypeOption.Timestamp: case SqlDataTypeOption.Rowversion:
                    bool fixedSize = Option(type) == SqlDataTypeOption.Binary;
                    if (!IsText(value)) return "UNHEX(LPAD(HEX(" + v + "), " + 2 * (fixedSize && n > 0 ? n : 4) + ", '0'))";
                    return fixedSize && n > 0 ? "CAST(" + v + " AS BINARY(" + n + "))" : v;
            }
            // Without a length this is CHAR of any length, whereas T-SQL's CAST to a character
            // type without a length gives 30 characters.
            if (IsCharacter(type)) return n > 0 ? "CAST(" + v + " AS CHAR(" + n + "))" : "CAST(" + v + " AS CHAR)";
            throw new NotSupportedException("CAST AS " + Option(type));
        }

        /// <summary>CONTAINSTABLE(table, columns, condition) becomes a derived table of the full-text index's
        /// matches with the columns Key and Rank; the condition is turned into MariaDB's boolean mode.</summary>
        string ContainsTable(FullTextTableReference node)
        {
            if (node.FullTextFunctionType != FullTextFunctionType.Contains) throw new NotSupportedException("FREETEXTTABLE");
            string table = node.TableName.BaseIdentifier.Value;
            Tuple<string, string[]> columns = fullText(table);
            string match = "MATCH(" + string.Join(", ", columns.Item2.Select(c => "`" + c + "`")) + ") AGAINST (";
            StringLiteral literal = node.SearchCondition as StringLiteral;
            if (literal != null)
                match += "'" + ToBooleanMode(literal.Value).Replace("'", "''") + "'";
            else
            {
                match += Render(node.SearchCondition);
                SearchParameters.Add(((VariableReference)node.SearchCondition).Name);
            }
            match += " IN BOOLEAN MODE)";
            // The Rank column is MATCH's relevance, a floating-point score, where SQL Server's
            // RANK is an integer from 0 to 1000.
            return "(SELECT `" + columns.Item1 + "` AS `Key`, " + match + " AS `Rank` FROM " + Render(node.TableName)
                + " WHERE " + match + ") " + (node.Alias == null ? "AS CONTAINSTABLE" : Render(node.Alias));
        }

        /* Statements */

        string Statement(TSqlStatement statement)
        {
            IfStatement ifStatement = statement as IfStatement;
            if (ifStatement != null)
            {
                compound = true;
                return "IF " + Render(ifStatement.Predicate) + " THEN " + Block(ifStatement.ThenStatement)
                    + (ifStatement.ElseStatement == null ? "" : " ELSE " + Block(ifStatement.ElseStatement)) + " END IF";
            }
            BeginEndBlockStatement block = statement as BeginEndBlockStatement;
            if (block != null)
            {
                compound = true;
                return "BEGIN " + Block(block) + " END";
            }
            // T-SQL's local variables become user variables: DECLARE sets them to their start value.
            DeclareVariableStatement declare = statement as DeclareVariableStatement;
            if (declare != null)
                return string.Join(";\n", declare.Declarations.Select(d =>
                {
                    declared[d.VariableName.Value] = d.DataType;
                    // User variables outlive the command on the connection, unlike T-SQL's local
                    // variables, which end with the batch, so this SET resets them. They carry no
                    // type, and only values assigned through Assigned are cast to the declared
                    // one.
                    return "SET " + d.VariableName.Value + " = " + (d.Value == null ? "NULL" : Assigned(d.VariableName.Value, d.Value));
                }));
            ExecuteStatement exec = statement as ExecuteStatement;
            if (exec != null)
            {
                ExecutableProcedureReference procedure = (ExecutableProcedureReference)exec.ExecuteSpecification.ExecutableEntity;
                return "CALL " + Render(procedure.ProcedureReference) + "(" + string.Join(", ", procedure.Parameters.Select(p => Render(p.ParameterValue))) + ")";
            }
            // Full-text indexes of MariaDB are kept up to date on each write: nothing to rebuild.
            if (statement is FullTextCatalogStatement) return "DO 0";
            UpdateStatement update = statement as UpdateStatement;
            if (update != null && update.UpdateSpecification.FromClause != null)
            {
                UpdateSpecification u = update.UpdateSpecification;
                return Prefix(update) + "UPDATE " + Render(u.FromClause.FirstTokenIndex + 1, u.FromClause.LastTokenIndex)
                    + " SET " + string.Join(", ", u.SetClauses.Select(Render)) + (u.WhereClause == null ? "" : " " + Render(u.WhereClause));
            }
            DeleteStatement delete = statement as DeleteStatement;
            if (delete != null && delete.DeleteSpecification.FromClause != null)
            {
                DeleteSpecification d = delete.DeleteSpecification;
                return Prefix(delete) + "DELETE " + Render(d.Target) + " " + Render(d.FromClause) + (d.WhereClause == null ? "" : " " + Render(d.WhereClause));
            }
            SelectStatement select = statement as SelectStatement;
            QuerySpecification query = select == null ? null : select.QueryExpression as QuerySpecification;
            if (query != null && query.SelectElements.All(e => e is SelectSetVariable))
            {
                // SELECT @x = e FROM ... assigns without a result set: SELECT e INTO @x FROM ...
                List<SelectSetVariable> sets = query.SelectElements.Cast<SelectSetVariable>().ToList();
                return Render(select.FirstTokenIndex, query.SelectElements[0].FirstTokenIndex - 1)
                    + string.Join(", ", sets.Select(s => Assigned(s.Variable.Name, s.Expression)))
                    + " INTO " + string.Join(", ", sets.Select(s => s.Variable.Name))
                    + Render(sets.Last().LastTokenIndex + 1, TrimEnd(select.LastTokenIndex));
            }
            // DROP TABLE of a #temp table drops the temporary table only: a plain DROP TABLE would commit.
            DropTableStatement drop = statement as DropTableStatement;
            if (drop != null && drop.Objects.All(o => o.BaseIdentifier.Value.StartsWith("#")))
                return "DROP TEMPORARY TABLE " + Render(drop.Objects.First().FirstTokenIndex, TrimEnd(drop.LastTokenIndex));
            if (select != null && select.Into != null)
            {
                // SELECT ... INTO #t makes a temporary table.
                int into = select.Into.FirstTokenIndex - 1;
                while (tokens[into].TokenType != TSqlTokenType.Into) into--;
                return "CREATE TEMPORARY TABLE " + Render(select.Into) + " AS "
                    + Render(select.FirstTokenIndex, TrimEnd(select.LastTokenIndex), Tuple.Create(into, select.Into.LastTokenIndex));
            }
            return Render(statement.FirstTokenIndex, TrimEnd(statement.LastTokenIndex));
        }

        string Prefix(StatementWithCtesAndXmlNamespaces statement)
        {
            return statement.WithCtesAndXmlNamespaces == null ? "" : Render(statement.WithCtesAndXmlNamespaces) + " ";
        }

        /// <summary>A value assigned to a declared variable takes the variable's type.</summary>
        string Assigned(string variable, ScalarExpression value)
        {
            DataTypeReference type;
            return declared.TryGetValue(variable, out type) && type is SqlDataTypeReference ? Cast(value, type) : Render(value);
        }

        string Block(TSqlStatement statement)
        {
            BeginEndBlockStatement block = statement as BeginEndBlockStatement;
            IEnumerable<TSqlStatement> list = block == null ? new[] { statement } : (IEnumerable<TSqlStatement>)block.StatementList.Statements;
            return string.Concat(list.Select(s => Statement(s) + ";"));
        }

        int TrimEnd(int last)
        {
            while (last > 0 && (tokens[last].TokenType == TSqlTokenType.Semicolon || IsBlank(tokens[last]))) last--;
            return last;
        }

        static bool IsBlank(TSqlParserToken t)
        {
            return t.TokenType == TSqlTokenType.WhiteSpace || t.TokenType == TSqlTokenType.SingleLineComment || t.TokenType == TSqlTokenType.MultilineComment;
        }

        static Tuple<int, int> Range(TSqlFragment f) { return Tuple.Create(f.FirstTokenIndex, f.LastTokenIndex); }

        /* Rendering: the original tokens, with each rule applied where its construct starts. */

        string Render(TSqlFragment f) { return Render(f.FirstTokenIndex, f.LastTokenIndex); }

        string Render(int first, int last, Tuple<int, int> omit = null)
        {
            StringBuilder sb = new StringBuilder();
            for (int i = first; i <= last; i++)
            {
                if (omit != null && i >= omit.Item1 && i <= omit.Item2) continue;
                List<TSqlFragment> list;
                TSqlFragment rule = null;
                if (rules.TryGetValue(i, out list))
                    rule = list.Where(f => f.LastTokenIndex <= last && !busy.Contains(f)).OrderByDescending(f => f.LastTokenIndex).FirstOrDefault();
                if (rule != null)
                {
                    busy.Add(rule);
                    sb.Append(Rule(rule));
                    busy.Remove(rule);
                    i = rule.LastTokenIndex;
                    continue;
                }
                sb.Append(Token(tokens[i]));
            }
            return sb.ToString();
        }

        static readonly HashSet<string> reserved = new HashSet<string>("RECURSIVE ROWS RANGE OVER READ WRITE KEYS LIMIT INTERVAL LONG USAGE".Split(' '), StringComparer.OrdinalIgnoreCase);

        static string Token(TSqlParserToken t)
        {
            if (t.TokenType == TSqlTokenType.SingleLineComment || t.TokenType == TSqlTokenType.MultilineComment) return " ";
            // #temp names: the name keeps its '#', quoted.
            if (t.Text.StartsWith("#")) return "`" + t.Text + "`";
            if (t.Text.StartsWith("[#")) return "`" + t.Text.Substring(1, t.Text.Length - 2) + "`";
            // Names that MariaDB reserves and T-SQL does not are quoted.
            if (t.TokenType == TSqlTokenType.Identifier && reserved.Contains(t.Text)) return "`" + t.Text + "`";
            return t.Text;
        }

        /// <summary>A search condition in CONTAINS syntax ("a*" AND "b c" OR d, AND NOT, FORMSOF, NEAR)
        /// in MariaDB's boolean mode (+a* +"b c", ...).</summary>
        internal static string ToBooleanMode(string condition)
        {
            int i = 0;
            return Or(condition ?? "", ref i);
        }

        static string Or(string s, ref int i)
        {
            List<List<string>> alternatives = new List<List<string>> { And(s, ref i) };
            while (Keyword(s, ref i, "OR") || Keyword(s, ref i, "|")) alternatives.Add(And(s, ref i));
            if (alternatives.Count == 1) return string.Join(" ", alternatives[0]);
            return string.Join(" ", alternatives.Select(a => a.Count == 1 && a[0].StartsWith("+") ? a[0].Substring(1) : "(" + string.Join(" ", a) + ")"));
        }

        static List<string> And(string s, ref int i)
        {
            List<string> parts = new List<string>();
            string sign = "+";
            for (string term; (term = Term(s, ref i)) != null; )
            {
                parts.Add(sign + term);
                sign = "+";
                // NEAR and ~ are read as AND: both terms are required, but not that they lie close
                // together as SQL Server's NEAR requires.
                if (!(Keyword(s, ref i, "AND") || Keyword(s, ref i, "&") || Keyword(s, ref i, "NEAR") || Keyword(s, ref i, "~")))
                {
                    int j = i;
                    if (Keyword(s, ref j, "OR") || Keyword(s, ref j, "|") || Peek(s, i) == ')' || Peek(s, i) == '\0') break;
                }
                if (Keyword(s, ref i, "NOT") || Keyword(s, ref i, "!")) sign = "-";
            }
            return parts;
        }

        static string Term(string s, ref int i)
        {
            Skip(s, ref i);
            if (i >= s.Length || s[i] == ')') return null;
            if (s[i] == '(')
            {
                i++;
                string inner = Or(s, ref i);
                Skip(s, ref i);
                if (i < s.Length && s[i] == ')') i++;
                return "(" + inner + ")";
            }
            if (s[i] == '"')
            {
                int end = s.IndexOf('"', i + 1);
                if (end < 0) end = s.Length;
                string phrase = s.Substring(i + 1, end - i - 1);
                i = Math.Min(end + 1, s.Length);
                return Word(phrase);
            }
            if (Keyword(s, ref i, "FORMSOF"))
            {
                // FORMSOF(INFLECTIONAL|THESAURUS, term, ...): the words' forms by prefix.
                Skip(s, ref i);
                int close = s.IndexOf(')', i);
                string[] args = s.Substring(i + 1, (close < 0 ? s.Length : close) - i - 1).Split(',');
                i = close < 0 ? s.Length : close + 1;
                // THESAURUS is treated like INFLECTIONAL: each term becomes a prefix search, with
                // no lookup of synonyms or irregular forms.
                return "(" + string.Join(" ", args.Skip(1).Select(a => Word(a.Trim().Trim('"').TrimEnd('*') + "*"))) + ")";
            }
            int start = i;
            while (i < s.Length && !char.IsWhiteSpace(s[i]) && s[i] != '(' && s[i] != ')' && s[i] != '"') i++;
            return Word(s.Substring(start, i - start));
        }

        /// <summary>A word ending in * is a prefix; anything but a plain word is searched as a phrase.</summary>
        static string Word(string text)
        {
            string word = text.Trim().TrimEnd('*').Trim();
            bool plain = word.Length > 0 && word.All(c => char.IsLetterOrDigit(c) || c == '_');
            return plain && text.Trim().EndsWith("*") ? word + "*" : "\"" + word + "\"";
        }

        static bool Keyword(string s, ref int i, string word)
        {
            Skip(s, ref i);
            if (string.Compare(s, i, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
            int end = i + word.Length;
            if (char.IsLetter(word[0]) && end < s.Length && char.IsLetterOrDigit(s[end])) return false;
            i = end;
            return true;
        }

        static char Peek(string s, int i)
        {
            Skip(s, ref i);
            return i < s.Length ? s[i] : '\0';
        }

        static void Skip(string s, ref int i)
        {
            while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
        }
    }
}
