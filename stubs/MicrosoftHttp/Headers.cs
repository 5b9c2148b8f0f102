// Stand-in for the Microsoft.Http client library (no registry serves it): the request headers that the Wildcat
// REST client sets, each kept as the text HttpClient sends.
using System;
using System.Collections.Generic;

namespace Microsoft.Http.Headers
{
    public class RequestHeaders
    {
        public RequestHeaders()
        {
            Cookie = new HeaderValues<Cookie>(value => new Cookie(value));
        }

        public HeaderValues<Cookie> Cookie { get; private set; }

        public ProductOrComment UserAgent { get; set; }
    }

    public class HeaderValues<T> : List<T>
    {
        readonly Func<string, T> _parse;

        public HeaderValues(Func<string, T> parse)
        {
            _parse = parse;
        }

        public void AddString(string value)
        {
            Add(_parse(value));
        }
    }

    // A header value, kept as the text that is sent.
    public abstract class HeaderText
    {
        readonly string _text;

        protected HeaderText(string text)
        {
            _text = text;
        }

        public override string ToString()
        {
            return _text;
        }
    }

    // One "name=value" pair of the Cookie header.
    public class Cookie : HeaderText
    {
        public Cookie(string value) : base(value)
        {
        }
    }

    public class Product : HeaderText
    {
        public Product(string value) : base(value)
        {
        }
    }

    public class ProductOrComment : HeaderText
    {
        public ProductOrComment(Product product) : base(product.ToString())
        {
        }
    }
}
