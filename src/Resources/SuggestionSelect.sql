-- SuggestionSelect: the collected suggestions that start with the typed text, at most TOP of them (placeholders INPUTTEXT, TOP)
DECLARE @InputText nvarchar(4000);
SET @InputText = <<INPUTTEXT>>;
DECLARE @Top int;
SET @Top = <<TOP>>;

SELECT TOP (@Top) Suggestion
FROM SQLLocator.Suggestion
WHERE LEFT(Suggestion, LEN(@InputText)) = @InputText
ORDER BY Suggestion;
