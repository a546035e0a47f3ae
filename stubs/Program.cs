// STAND-IN for the attendance web service that cytaVan's clients and altaRio's Cartellino.Export call.
// The real service can't be had: this small replacement answers on https://localhost:44399/api/ak as
// ../shared/stub-protocol.md describes, keeping its data in memory (loaded from seed.json at start).
// Usage: dotnet AttendanceService.dll [folder holding seed.json, localhost.crt and localhost.key]
using System.Security.Cryptography.X509Certificates;
using Microsoft.AspNetCore.Http.Features;

var folder = args.Length > 0 ? args[0] : Directory.GetCurrentDirectory();
var service = new AttendanceService(Path.Combine(folder, "seed.json"));
var certificate = X509Certificate2.CreateFromPemFile(Path.Combine(folder, "localhost.crt"), Path.Combine(folder, "localhost.key"));

var builder = WebApplication.CreateSlimBuilder();
builder.Logging.SetMinimumLevel(LogLevel.Warning);
builder.WebHost.ConfigureKestrel(kestrel => kestrel.ListenLocalhost(44399, listen => listen.UseHttps(certificate)));
var app = builder.Build();

const string prefix = "/api/ak/";
app.Run(async context =>
{
    var target = context.Features.Get<IHttpRequestFeature>().RawTarget;
    if (!target.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
    {
        context.Response.StatusCode = 404;
        return;
    }
    var body = "";
    if (HttpMethods.IsPost(context.Request.Method))
        body = await new StreamReader(context.Request.Body, System.Text.Encoding.UTF8).ReadToEndAsync();
    var reply = service.Handle(Uri.UnescapeDataString(target.Substring(prefix.Length)), body);
    context.Response.ContentType = "text/plain; charset=utf-8";
    await context.Response.WriteAsync(reply);
});

Console.WriteLine("Attendance web service stand-in listening on https://localhost:44399/api/ak");
app.Run();
